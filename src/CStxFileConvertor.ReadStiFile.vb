' Loads one heat-exchanger case from a sequential text file named by m_filename_sti into
' class-level fields, reading values in a fixed order. First come unit and header lines and the
' fouling resistances, then a geometry block whose layout depends on the first letter of des, then
' a shared block of options, materials and costs, up to 48 raw lines, and up to four optional
' trailing blocks, each led by a version tag. Before each read, msg is set to the name of the
' field about to be read, so a failure can report where the file stopped matching the expected
' layout. The function returns 0 when every read succeeds and -1 after any exception, and the
' Finally block closes the file number in both cases.
Option Strict Off
Option Explicit On

Partial Public Class CStxFileConvertor

    'Added 6-1-2017

    Private Function ReadStiFile(ByRef errorMsg As String) As Integer
        ' Names the field currently being read, for the Catch message. It is not initialised, so
        ' if FileOpen fails before the first assignment it is still Nothing, which VB compares
        ' equal to "", and errorMsg then stays empty even though -1 is returned.
        Dim msg As String
        Dim err_code As Integer = 0

        ' Cleared first so a caller that gets 0 back also sees an empty message.
        errorMsg = ""
        'read data from .Sti file
        Dim intSti As Integer = FreeFile()
        Try
            ' Sequential Input mode: every Input or LineInput call below consumes the next value
            ' in the file, so the order of reads is the file format itself, and reading past the
            ' end raises an exception that lands in the Catch.
            FileOpen(intSti, m_filename_sti, OpenMode.Input)

            msg = "The units the input file is in" 'Added 6-1-2017
            ' Input reads one comma- or newline-delimited value and converts it to the type of the
            ' target variable, so several Input values may share one line of the file.
            Input(intSti, unit_type)

            ' The six descriptive header values are read with LineInput, which takes the whole
            ' line, so a comma inside a job number or case description does not split it into two
            ' fields.
            msg = "The filename ending with .STI"
            j0 = LineInput(intSti)
            msg = "Job number"
            job = LineInput(intSti)
            msg = "Item number"
            item = LineInput(intSti)
            msg = "Case description"
            casec = LineInput(intSti)
            msg = "Hot fluid name"
            hotname = LineInput(intSti)
            msg = "Cold fluid name"
            cldname = LineInput(intSti)

            msg = "Rating, Design or Evaluation"
            des = LineInput(intSti)

            msg = "The units you want I/O to be"
            eng = LineInput(intSti)

            ' The fouling resistances go back to delimited Input, so they may sit on one line or
            ' on separate lines.
            msg = "Hot fouling resistance,"
            Input(intSti, HOTFF)
            msg = "Cold fouling resistance"
            Input(intSti, CLDFF)


            Dim intStlen, intPst As Short
            Dim strTmp1, strTmp2 As String

            'get the file name
            intPst = InStrRev(m_filename_sti, "\")

            ' Strips the folder and the extension. For "C:\jobs\pump.sti", InStrRev gives 8 and
            ' Len gives 16, so Right keeps 8 characters ("pump.sti") and Left keeps 4 ("pump"). If
            ' there is no backslash, InStrRev returns 0 and the whole name is kept. A name shorter
            ' than 4 characters gives Left a negative length, which throws and is reported as an
            ' error.
            intStlen = Len(m_filename_sti)
            strTmp1 = Right(m_filename_sti, intStlen - intPst)
            intStlen = Len(strTmp1)
            strTmp2 = Left(strTmp1, intStlen - 4) '4- length of ".sti"

            ' Only the first character is tested, and the comparison is case-sensitive: "Design"
            ' takes this branch, while "Rating", "Evaluation" or a lowercase "design" take the
            ' Else branch. Both branches start with the same fields, tema through ttyp, but then
            ' diverge, so the file must have been written for the same case type.
            If Left(des, 1) = "D" Then 'begin if des = Design

                msg = "TEMA type, i.e., BEU, AFT, etc"
                Input(intSti, tema)
                msg = "Minimum shells in series"
                Input(intSti, minss)
                msg = "Minimum shells in parallel"
                Input(intSti, minsp)
                msg = "Minimum number of tube passes"
                Input(intSti, mintp)
                msg = "Tube length"
                Input(intSti, tubel)
                msg = "Tube outside diameter"
                Input(intSti, tod)

                msg = "Tube thickness"
                Input(intSti, thk)

                msg = "Tube pitch"
                Input(intSti, pitch)
                msg = "Tube layout angle"
                Input(intSti, tla)

                msg = "Tube type"
                Input(intSti, ttyp)
                msg = "Cold side design pressure"
                Input(intSti, clddp)
                msg = "Hot side design pressure"
                Input(intSti, hotdp)
                msg = "Shellside corrosion allowance"
                Input(intSti, ca)
                msg = "Hot fluid in shell or tubes"
                Input(intSti, hotfl)
                msg = "Hor or vert tubes"
                Input(intSti, horver)
                msg = "Do vibration calc?"
                Input(intSti, vibcalc)
                msg = "Baffle type"
                Input(intSti, baftyp)
                msg = "Vert or hor baffle cut"
                Input(intSti, bcvh)
                msg = "Baffle cut (specify only for NTIW baffles)"
                Input(intSti, bc)
                ' Only the design layout carries these upper limits and the two Y/N fix flags, and
                ' it has no tube count or fixed geometry fields.
                msg = "Maximum shell diameter"
                Input(intSti, maxdia)
                msg = "Maximum baffle spacing"
                Input(intSti, maxbp)
                msg = "Maximum shells in series"
                Input(intSti, maxss)
                msg = "Maximum shells in parallel"
                Input(intSti, maxsp)
                msg = "Maximum U value (service rate)"
                Input(intSti, maxu)
                msg = "Fix number of tube passes at minimum at mintp (Y or N)"
                Input(intSti, fixtp)
                msg = "Fix baffle spacing at maximum value (Y or N)"
                Input(intSti, fixbp)

            Else

                msg = "TEMA type, i.e., BEU, AFT, etc"
                Input(intSti, tema)
                msg = "Minimum shells in series"
                Input(intSti, minss)
                msg = "Minimum shells in parallel"
                Input(intSti, minsp)
                msg = "Minimum number of tube passes"
                Input(intSti, mintp)
                msg = "Tube length"
                Input(intSti, tubel)
                msg = "Tube outside diameter"
                Input(intSti, tod)

                msg = "Tube thickness"
                Input(intSti, thk)
                msg = "Tube pitch"
                Input(intSti, pitch)
                msg = "Tube layout angle"
                Input(intSti, tla)
                msg = "Tube type"
                Input(intSti, ttyp)
                ' The rating/evaluation layout places the tube count between tube type and cold
                ' design pressure, so a design-style file read through this branch would be
                ' shifted by one value from here on.
                msg = "number of  tubes/shells"
                Input(intSti, nts)
                msg = "Cold side design pressure"
                Input(intSti, clddp)
                msg = "Hot side design pressure"
                Input(intSti, hotdp)
                msg = "Shellside corrosion allowance"
                Input(intSti, ca)
                msg = "Hot fluid in shell or tubes"
                Input(intSti, hotfl)
                msg = "Hor or vert tubes"
                Input(intSti, horver)
                msg = "Do vibration calc ?"
                Input(intSti, vibcalc)
                msg = "Baffle type"
                Input(intSti, baftyp)
                msg = "Vert or hor baffle cut"
                Input(intSti, bcvh)
                msg = "Baffle cut (specify only for NTIW baffles)"
                Input(intSti, bc)
                ' From the central baffle spacing through the bundle clearance, this branch reads
                ' the fixed geometry (nozzle sizes, end spacings, tube spans, shell ID) that the
                ' design branch does not read.
                msg = "Central baffle spacing"
                Input(intSti, cbp)
                msg = "Chan inlet nozzle dia"
                Input(intSti, cidia)
                msg = "Chan outlet nozzle dia"
                Input(intSti, codia)
                msg = "Shell inlet nozzle dia"
                Input(intSti, sidia)
                msg = "Shell outlet nozzle dia"
                Input(intSti, sodia)
                msg = "Inlet baffle spacing"
                Input(intSti, ibp)
                msg = "Outlet baffle spacing"
                Input(intSti, obp)
                msg = "Max inlet tube span"
                Input(intSti, mxits)
                msg = "Max central tube span"
                Input(intSti, mxcts)
                msg = "Max outlet tube span"
                Input(intSti, mxots)
                msg = "Shell inside dia"
                Input(intSti, sid)
                msg = "Bundle to shell diametral clearance"
                Input(intSti, dsotl)

            End If
            ' Both branches rejoin here, and the rest of the layout is the same for every case
            ' type.
            msg = "Distributor belts (Y or N)"
            Input(intSti, vapblts)
            msg = "Impingement plate at inlet (Y or N)"
            Input(intSti, imppl)
            msg = "Inlet nozzle factor (sets drop under inlet nozzle = nozz_id / inf)"
            Input(intSti, inf)
            msg = "Outlet nozzle factor (sets drop under outlet nozzle = nozz_id / onf)"
            Input(intSti, onf)
            msg = "Shell side nozzles on the same side? (Y or N)"
            Input(intSti, SAME)
            msg = "Symmetrical bundle? (Y or N)"
            Input(intSti, symm)
            msg = "Provide cleaning lanes (45 and 90 degree layouts only) (Y or N)"
            Input(intSti, clanes)
            msg = "Inlet beyond U-bends? (Y or N)"
            Input(intSti, inbub)
            msg = "Outlet beyond U-bends? (Y or N)"
            Input(intSti, onbub)
            msg = "Minimum bend radius for U bends (bend radius / tube od)"
            Input(intSti, minrad)
            msg = "Number of inlet nozzles"
            Input(intSti, nin)
            msg = "Number of outlet nozzles"
            Input(intSti, non)
            msg = "Kettle inside diameter"
            Input(intSti, kdia)
            msg = "Tube material thermal conductivity"
            Input(intSti, tubek)
            msg = "Tube material density"
            Input(intSti, tubden)
            msg = "Tube material modulus of elasticity"
            Input(intSti, tubmod)
            msg = "Max allowable tube stress"
            Input(intSti, tubstr)
            msg = "Max tubesheet stress"
            Input(intSti, tsstr)
            msg = "Shell pipe stress (pipe size shells)"
            Input(intSti, spstr)
            msg = "Atm bolt stress"
            Input(intSti, abstr)
            msg = "Oper bolt stress"
            Input(intSti, obstr)
            msg = "Gasket selection code"
            Input(intSti, gsksc)
            msg = "Gasket ""Y?factor"
            Input(intSti, gskty)
            msg = "Gasket ""M?factor"
            Input(intSti, gsktm)
            msg = "Gasket ""B?factor"
            Input(intSti, gsktb)
            msg = "Tube to floating head clearance"
            Input(intSti, TFHC)
            msg = "Tube to pass rib clearance"
            Input(intSti, tprib)
            msg = "Baffle thickness"
            Input(intSti, bafthk)
            msg = "Baffle to shell diametral clearance"
            Input(intSti, bsclr)
            msg = "Tube to baffle diametral clearance"
            Input(intSti, tbclr)
            msg = "Bypass exact tube count? (Y or N)"
            Input(intSti, tucnt)
            msg = "Shell coef multiplier"
            Input(intSti, ssmult)
            msg = "Tube coef multiplier"
            Input(intSti, tsmult)
            msg = "Include natural convection inside tubes? (Y or N)"
            Input(intSti, incnc)
            msg = "Specified tubeside coef"
            Input(intSti, HI)
            msg = "Specified shellside coef"
            Input(intSti, ho)
            msg = "Max tubeside coef"
            Input(intSti, himax)
            msg = "Max shellside coef"
            Input(intSti, homax)
            msg = "Specified tubeside condensing film coef"
            Input(intSti, hci)
            msg = "Specified shellside condensing film coef"
            Input(intSti, hco)
            msg = "Specified nucleate boiling coef"
            Input(intSti, hnb)
            msg = "Max nucleate boiling heat flux (to check for film boiling only)"
            Input(intSti, qamax)
            msg = "Stability constant for fluid elastic whirling"
            Input(intSti, beta)
            msg = "Log decrement for tube bundle"
            Input(intSti, lgdecr)
            msg = "Specified fraction of flow through bundle on shellside"
            Input(intSti, FF)

            msg = "Tube id for low fintubes"
            Input(intSti, dti)
            msg = "Equivalent diameter for fintube"
            Input(intSti, deq)

            msg = "Surface per unit length for fintube"
            Input(intSti, SURF)
            msg = "Fin thickness"
            Input(intSti, finthk)

            msg = "Vertical velocity coeff for kettle sizing"
            Input(intSti, kvert)
            msg = "Horizontal velocity coef for kettle sizing"
            Input(intSti, khorz)
            msg = "Specify shellside boiling as pool or convective"
            Input(intSti, poolcon)

            msg = "Include nucleate boiling effect inside tubes(Y or N)"
            Input(intSti, incnb)


            msg = "Constant for curve fit nucleate boiling curve"
            Input(intSti, curva)
            msg = "Exponent for curve fit nucleate boiling curve"
            Input(intSti, curvb)
            msg = "Specify a curve fit correlation for specific fluids"
            Input(intSti, crvfl)
            msg = "Vertical thermosiphon?"
            Input(intSti, VTR1)
            ' InStr returns a position, or 0 when the text is absent, and Or combines the two
            ' integers bitwise, so any nonzero result counts as True under Option Strict Off. For
            ' example, "Y" gives 1 Or 0 = 1. The test is case-sensitive and matches Y or F
            ' anywhere in the text. When it is false, these five values are not in the file, and
            ' vtr, LL, pvc, leq and cocf keep whatever they held before.
            If InStr(VTR1, "Y") Or InStr(VTR1, "F") Then
                msg = "Calculation type (P or F)"
                Input(intSti, vtr)
                msg = "Liquid level above bottom tubesheet"
                Input(intSti, LL)
                msg = "Percent pressure drop in inlet valve"
                Input(intSti, pvc)
                msg = "Equivalent length of inlet line"
                Input(intSti, leq)

                msg = "Countercurrent or parallel flow?"
                Input(intSti, cocf)

            End If

            ' The reads resume here for all files, whether or not the thermosiphon block was
            ' present.
            msg = "Vary hot flow Evaluation case?"
            Input(intSti, hotev)

            msg = "Vary cold flow Evaluation case?"
            Input(intSti, cldev)

            msg = "Channel material"
            Input(intSti, chmat)

            msg = "Shell material"
            Input(intSti, shmat)

            msg = "Tube material"
            Input(intSti, tubmat)

            msg = "Tubesheet material"
            Input(intSti, tsmat)

            ' The cost section begins here: currency label, exponent, and the weight and length
            ' bases, followed by unit costs for each material form and the labor rates and
            ' multipliers.
            msg = "Currency (any name)"
            Input(intSti, cur)
            msg = "Exponent (like dollars x 10 +00)"
            Input(intSti, xpn)
            msg = "Weight basis for cost info (lb or kg)"
            Input(intSti, wgt)
            msg = "Length basis for cost (ft or meter)"
            Input(intSti, lgn)
            msg = "Cost per unit weight: CS tubing"
            Input(intSti, CSTUB_CS)

            msg = "Cost per unit weight: SS tubing"
            Input(intSti, SSTUB_CS)
            msg = "Cost per unit weight: CN tubing (Copper Nickel)"
            Input(intSti, CNTUB_CS)

            msg = "Cost per unit weight: TI tubing"
            Input(intSti, TITUB_CS)
            msg = "Cost per unit weight: AD tubing"
            Input(intSti, ADTUB_CS)
            msg = "Cost per unit weight CS plate"
            Input(intSti, CSPL_CS)
            msg = "Cost per unit weight SS plate"
            Input(intSti, SSPL_CS)
            msg = "Cost per unit weight CN plate"
            Input(intSti, CNPL_CS)
            msg = "Cost per unit weight Ti plate"
            Input(intSti, TIPL_CS)
            msg = "Cost per unit weight NRB tubing"
            Input(intSti, NRBPL_CS)
            msg = "Cost per unit weight CS forging"
            Input(intSti, CSFRG_CS)
            msg = "Cost per unit weight SS forging"
            Input(intSti, SSFRG_CS)
            msg = "Cost per unit weight CS pipe"
            Input(intSti, CSPIPE_CS)
            msg = "Cost per unit weight CS pipe"
            Input(intSti, SSPIPE_CS)

            msg = "Cost per unit length tubing (overrides per unit weight)"
            Input(intSti, tublen_cs)
            msg = "Cost per manhour: machine labor"
            Input(intSti, maclab_cs)
            msg = "Cost per manhour: fabrication labor"
            Input(intSti, fablab_cs)

            msg = "Machine labor multiplier"
            Input(intSti, maclab_ml)
            msg = "Fabrication labor multiplier"
            Input(intSti, fablab_ml)

            ' Reads up to 48 further lines as whole-line text. Once the end of the file is reached
            ' the loop keeps counting but reads nothing more, so the remaining strArr entries keep
            ' their earlier contents. strArr must accept index 48.
            For ii = 1 To 48
                If Not EOF(intSti) Then
                    ' The line number becomes part of msg, e.g. "strArr12", so an error message
                    ' shows which raw line failed.
                    msg = "strArr" & CStr(ii)
                    strArr(ii) = LineInput(intSti)
                End If
            Next ii

            ' Copies selected raw lines into named fields: entries 3, 5, 7, 8, 46 and 47 are kept
            ' as text.
            String3 = strArr(3)
            String5 = strArr(5)
            String7 = strArr(7)
            String8 = strArr(8)
            ' Val parses the leading numeric part of a line and returns 0 for empty or non-numeric
            ' text. For example, Val("150 F") gives 150 and Val("") gives 0.
            dTempDsgnHS = Val(strArr(11))

            dTempDsgnCS = Val(strArr(16))
            dCorrCS = Val(strArr(17))

            String46 = strArr(46)
            String47 = strArr(47)
            String48 = strArr(48)

            'the following is added on 9/30/2016
            If Not EOF(intSti) Then 'the following lines are only available in certain versions
                ' Each optional trailing block starts with a tag value, and its fields are read
                ' only when the tag matches exactly. If the tag does not match, that block's
                ' fields are not consumed, so the next block reads the following value as its own
                ' tag. A later block is therefore recognised only if every earlier block is
                ' present and correctly tagged.
                msg = "s_1"
                Input(intSti, s_ver_1)
                If s_ver_1 = "#Version 3.0.55" Then

                    msg = "Maximum span of a tube in the inlet baffle space"
                    Input(intSti, MaxInletSpan)
                    msg = "Maximum span of a tube in the outlet baffle space"
                    Input(intSti, MaxOutletSpan)
                    ' Per the field labels, each zone increment count is limited to 30, but no
                    ' check is made here.
                    msg = "Number of increments for zone 1 (30 max)"
                    Input(intSti, SpecZone1Incr)
                    msg = "Number of increments for zone 2 (30 max)"
                    Input(intSti, SpecZone2Incr)
                    msg = "Number of increments for zone 3 (30 max)"
                    Input(intSti, SpecZone3Incr)
                    msg = "Use twisted tape tube insert? (Y or N)"
                    Input(intSti, Tape)
                    msg = "Twist ratio, number of tube diameters per 180 degrees of twist"
                    Input(intSti, yTwist)
                    msg = "Tape thickness"
                    Input(intSti, TapeThk)
                    msg = "Pressure drop multiplier for tubeside"
                    Input(intSti, sfpdts)
                    msg = "Pressure drop multiplier for shellside"
                    Input(intSti, sfpdss)
                    msg = "Percent of flow area blocked due to fouling, tubeside"
                    Input(intSti, flblkts)
                    msg = "Percent of flow area blocked due to fouling, shellside"
                    Input(intSti, flblkss)
                    msg = "Include U-bend area in total surface area? (Y or N)"
                    Input(intSti, UseBendArea)
                    msg = "Shell open area in vapor belt at inlet"
                    Input(intSti, VapBeltAreaIN)
                    msg = "Shell open area in vapor belt at outlet"
                    Input(intSti, VapBeltAreaOut)
                    msg = "Thickness of one tubesheet (average of two different ones)"
                    Input(intSti, TubesheetThk)
                    msg = "Tubeside corrosion allowance"
                    Input(intSti, CorrAllowTS)
                    msg = "Fin height for longitudinal fins (double pipe or multitube)"
                    Input(intSti, FinHgt)
                    msg = "Number of tubes for type MTE (Multitube exchanger)"
                    Input(intSti, TubeCount)
                    msg = "Shroud the fins in a MTE? (Y or N)"
                    Input(intSti, ShroudFins)

                End If 'if s_ver_1 = "#Version 3.0.55" Then

            End If 'If Not EOF(intSti) Then 'the following lines are only available in certain versions
            'end added on 9/30/2016

            'the following is added on 11/9/2016
            If Not EOF(intSti) Then 'the following lines are only available in certain versions
                msg = "s_ver_2"
                Input(intSti, s_ver_2)
                ' Second optional block. It is reached only after the previous tag was read,
                ' whether or not that tag matched.
                If s_ver_2 = "#Version 3.1" Then

                    msg = "Specify the shell acoustic dimension for shell acoustic frequency"
                    Input(intSti, AcousticDimension)

                    msg = "Bypass the check for tube wall dryout in boiling cases? (Y or N)"
                    Input(intSti, BypassDrywall)

                End If 'If s_ver_2 = "#Version 3.1" Then

            End If ' If Not EOF(intSti) Then 'the following lines are only available in certain versions


            'the following is added on 1/20/2017
            If Not EOF(intSti) Then 'the following lines are only available in certain versions
                msg = "s_ver_3"
                Input(intSti, s_ver_3)
                ' Third optional block, holding a single Y/N flag.
                If s_ver_3 = "#Version 3.1.56" Then

                    msg = "Provide a deep laminar correction on shellside? (Y or N)"
                    Input(intSti, ShellSideLaminarFlow)

                End If 'If s_ver_3 = "#Version 3.1.56" Then
            End If 'If Not EOF(intSti) Then 'the following lines are only available in certain versions

            'the following is added on 6/6/2017
            If Not EOF(intSti) Then 'the following lines are only available in certain versions
                msg = "s_ver_4"
                Input(intSti, s_ver_4)
                ' Fourth and last optional block. Any data after it is not read by this function.
                If s_ver_4 = "#Version 3.5.0" Then

                    msg = "Select tubeside two phase correlaion (R, I or U)"
                    Input(intSti, TubesideCorrelation)
                    msg = "Set liquid level above top tubes in kettles"
                    Input(intSti, KettleLiqLevel)

                End If 'If s_ver_4 = "#Version 3.5.0" Then
            End If 'If Not EOF(intSti) Then 'the following lines are only available in certain versions


            ' Reached only when every read above succeeded.
            errorMsg = ""

        Catch ex As Exception
            ' Any exception, including a type conversion failure inside Input, ends all reading at
            ' the current field. Every field after that point keeps its previous value.
            err_code = -1 ' error happened, please pay attention
            If msg <> "" Then
                ' Inside Catch, Err.Description holds the caught exception's message, so the text
                ' names both the field being read and the runtime reason, e.g. "(Tube pitch)"
                ' followed by the conversion error.
                errorMsg = "error happened when reading the data ( " & msg & " ) from .sti file," & Err.Description
            End If
        Finally
            ' Runs after both success and failure, releasing the file number so a later FreeFile
            ' call can reuse it.
            FileClose(intSti)
        End Try

        ' Returns 0 for success or -1 after an exception. Callers should check this before relying
        ' on the fields set above, which may be only partly filled after a failure.
        ReadStiFile = err_code
    End Function

End Class
