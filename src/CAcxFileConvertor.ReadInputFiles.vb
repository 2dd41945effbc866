' Loads an air-cooler case from two sequential text files into class-level fields, one method per
' file. ReadAciFile reads design, geometry and cost settings from m_filename_aci in a fixed order.
' The first letter of the mode string chooses the field list. It then collects up to 90 trailing
' lines and parses selected ones into extra settings. ReadHotFile reads the process stream from
' m_filename_hot: flow, temperatures, duties, a five-point two-phase curve, and liquid and vapor
' properties. It then derives total duty and outlet pressure. Both keep sFunction naming the field
' about to be read so that a failure can be reported, return 0 on success or -1 on error, and
' close their file number in Finally.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ATVInterfacesVB



Partial Public Class CAcxFileConvertor

    ''' <summary>
    ''' Reads the .aci file value by value into class fields and returns 0 when every read succeeds.
    ''' It returns -1 at the first failing read, with errorMsg naming that field. Nothing is reset
    ''' beforehand, so fields not reached keep their earlier values.
    ''' </summary>
    Public Function ReadAciFile(ByRef errorMsg As String) As Integer
        Dim nameLen As Short
        Dim pindx2 As Short
        Dim FilewoPath As String
        Dim title As String
        Dim fnum94 As Integer
        Dim functionReturnValue As Integer
        Dim sFunction As String

        functionReturnValue = 0
        ' Strips the directory and a four-character extension to get the bare name. For
        ' "C:\jobs\case1.aci", InStrRev gives 8 and the length is 17, so Right keeps "case1.aci"
        ' (9 chars) and Left keeps 9 - 4 = 5 chars, "case1". With no backslash, InStrRev returns 0
        ' and the whole name is kept.
        pindx2 = InStrRev(m_filename_aci, "\")
        nameLen = Len(m_filename_aci)
        FilewoPath = Right(m_filename_aci, nameLen - pindx2)
        nameLen = Len(FilewoPath)
        ' These steps run before Try, so a file name under four characters makes Left throw out of
        ' the method instead of returning -1.
        title = Left(FilewoPath, nameLen - 4)
        ' FreeFile returns an unused file number, held in fnum94 so that Finally can close the
        ' same handle.
        fnum94 = FreeFile()

        Try
            ' m_filename_aci must be set before the call. If FileOpen fails, sFunction is still
            ' Nothing, which VB compares equal to "", so errorMsg is returned exactly as the
            ' caller passed it.
            FileOpen(fnum94, m_filename_aci, OpenMode.Input)
            '-----------output control

            sFunction = "Fileversion" 'Newer version have a higher number than the old version
            ' The first value doubles as a units code. A value under 10 is taken as the units code
            ' itself with no separate units entry, so 2 sets units_Aci to 2. A value of 10 or more
            ' is a version number, and the units code follows as the next field.
            Input(fnum94, Fileversion)
            If Fileversion < 10 Then
                units_Aci = Fileversion
            Else
                sFunction = "units_Aci"
                Input(fnum94, units_Aci)
            End If

            sFunction = "Filename"
            ' These header fields are read as whole lines, so their text may contain commas that
            ' Input would treat as field separators.
            j0 = LineInput(fnum94)
            sFunction = "Job number"
            job = LineInput(fnum94)
            sFunction = "Item number"
            item = LineInput(fnum94)
            sFunction = "Case description"
            casec = LineInput(fnum94)
            sFunction = "Tubeside fluid name"
            tsname = LineInput(fnum94)
            sFunction = "Design, rating, evaluation or natural draft"
            des = LineInput(fnum94)
            sFunction = "The units you want I/O to be"
            eng = LineInput(fnum94)

            sFunction = "Tubeside fouling resistance"
            ' From here on every value is positional: adding, removing or reordering a read shifts
            ' every later field, so the sequence must match the file's layout exactly.
            Input(fnum94, i_rfi)

            ' The first character of des selects the layout. "D" reads design limits: maximum U,
            ' bundle and bay widths, a tube-pass range, maximum fan diameter and driver power, and
            ' a target static pressure. Any other value reads a fixed geometry instead. The two
            ' lists differ in length and order, so a mode that does not match the file misaligns
            ' every following field.
            If Left(des, 1) = "D" Then
                sFunction = "Maximum U value, bare tube basis"
                Input(fnum94, i_ubmax)
                sFunction = "Maximum bundle width"
                Input(fnum94, i_bunmx)
                sFunction = "Maximum bay width"
                Input(fnum94, i_baymx)
                sFunction = "Number of tube rows"
                Input(fnum94, i_nr)
                sFunction = "Minimum number of tube passes"
                Input(fnum94, i_ntpmin)
                sFunction = "Pass arrangement: Counter, side-side or serpentine"
                Input(fnum94, i_zpass)
                sFunction = "Vary tube passes? (Y/N)"
                Input(fnum94, i_varypas)
                sFunction = "Tube pass increment"
                Input(fnum94, i_oddeve)
                sFunction = "Maximum number tube passes"
                Input(fnum94, i_ntpmx)
                sFunction = "Header material"
                Input(fnum94, i_hdrmat)
                sFunction = "Number of inlet nozzles per header"
                Input(fnum94, i_nin)
                sFunction = "Number of outlet nozzles per header"
                Input(fnum94, i_non)
                sFunction = "Tube material code"
                Input(fnum94, i_tubcod)
                sFunction = "Bare tube OD"
                Input(fnum94, i_dto)
                sFunction = "Bare tube thickness"
                Input(fnum94, i_xt)
                sFunction = "Straight tube length"
                Input(fnum94, i_L)
                sFunction = "Transverse tube pitch"
                Input(fnum94, i_pt)
                sFunction = "Tube thermal conductivity"
                Input(fnum94, i_tubek)
                sFunction = "Fin material code"
                Input(fnum94, i_fincod)
                sFunction = "Fin type"
                Input(fnum94, i_fintyp)
                sFunction = "Fin height"
                Input(fnum94, i_fh)
                sFunction = "Fin thickness"
                Input(fnum94, i_ft)
                sFunction = "Number of fins per unit length"
                Input(fnum94, i_nf)
                sFunction = "Fin thermal conductivity"
                Input(fnum94, i_fink)
                sFunction = "Air inlet temperature"
                Input(fnum94, i_tgin)
                sFunction = "Elevation above sea level"
                Input(fnum94, i_elev)
                sFunction = "Bundle face velocity at standard conditions (optional)"
                Input(fnum94, i_vfs)
                sFunction = "Airside static pressure loss (will design to this value)"
                Input(fnum94, i_sp)
                sFunction = "Fan type"
                Input(fnum94, i_fantyp)
                sFunction = "Number of fans per bay"
                Input(fnum94, i_fpb)
                sFunction = "Maximum fan diameter"
                Input(fnum94, i_fdiamx)
                sFunction = "Maximum driver power"
                Input(fnum94, i_dpwrmx)
                sFunction = "Fan efficiency"
                Input(fnum94, i_faneff)
                sFunction = "Drive efficiency"
                Input(fnum94, i_drveff)
                sFunction = "Uneven tubes per pass?(Y/N) (Two pass coolers only)"
                Input(fnum94, i_unevepas)
                sFunction = "The number of rows or percent of tubes in the first pass"
                Input(fnum94, i_nr1)
                sFunction = "The number of rows or percent of tubes in the second pass"
                Input(fnum94, i_nr2)
                sFunction = "Use twisted tape insert? (Y/N)"
                Input(fnum94, i_tape)
                sFunction = "Length of tube in tube diameters per 180 degrees of twist"
                Input(fnum94, i_ytwist)
                sFunction = "Tape thickness"
                Input(fnum94, i_del)
            Else
                ' The non-design layout reads fixed counts and sizes in place of the maxima: tubes
                ' per bundle, passes, bundles per bay, bays, nozzle diameters, fan diameter and
                ' driver power. i_wgt is read here and again in the cost block, where the later
                ' read overwrites it.
                sFunction = "Number of tubes per bundle"
                Input(fnum94, i_ntt)
                sFunction = "Number of tube rows"
                Input(fnum94, i_nr)
                sFunction = "Number of tube passes"
                Input(fnum94, i_ntp)
                sFunction = "Pass arrangement: Counter, side-side or serpentine"
                Input(fnum94, i_zpass)
                sFunction = "Number of bundles per bay"
                Input(fnum94, i_bnpby)
                sFunction = "Number of bays in parallel"
                Input(fnum94, i_baypar)
                sFunction = "Header material"
                Input(fnum94, i_hdrmat)
                sFunction = "Number of inlet nozzles per header"
                Input(fnum94, i_nin)
                sFunction = "Inlet nozzle diameter"
                Input(fnum94, i_diain)
                sFunction = "Number of outlet nozzles per header"
                Input(fnum94, i_non)
                sFunction = "Outlet nozzle diameter"
                Input(fnum94, i_diaout)
                sFunction = "Tube material code"
                Input(fnum94, i_tubcod)
                sFunction = "Bare tube OD"
                Input(fnum94, i_dto)
                sFunction = "Bare tube thickness"
                Input(fnum94, i_xt)
                sFunction = "Straight tube length"
                Input(fnum94, i_L)
                sFunction = "Transverse tube pitch"
                Input(fnum94, i_pt)
                sFunction = "Tube thermal conductivity"
                Input(fnum94, i_tubek)
                sFunction = "Fin material code"
                Input(fnum94, i_fincod)
                sFunction = "Fin type"
                Input(fnum94, i_fintyp)
                sFunction = "Fin height"
                Input(fnum94, i_fh)
                sFunction = "Fin thickness"
                Input(fnum94, i_ft)
                sFunction = "Number of fins per unit length"
                Input(fnum94, i_nf)
                sFunction = "Fin thermal conductivity"
                Input(fnum94, i_fink)
                sFunction = "Air inlet temperature"
                Input(fnum94, i_tgin)
                sFunction = "Elevation above sea level"
                Input(fnum94, i_elev)
                sFunction = "Bundle face velocity at standard conditions (optional)"
                Input(fnum94, i_vfs)
                sFunction = "Weight basis"
                Input(fnum94, i_wgt)
                sFunction = "Fan type"
                Input(fnum94, i_fantyp)
                sFunction = "Number of fans per bay"
                Input(fnum94, i_fpb)
                sFunction = "Fan diameter"
                Input(fnum94, i_fdia)
                sFunction = "Driver power"
                Input(fnum94, i_dpwr)
                sFunction = "Fan efficiency"
                Input(fnum94, i_faneff)
                sFunction = "Drive efficiency"
                Input(fnum94, i_drveff)
                sFunction = "Uneven tubes per pass?(Y/N) (Two pass coolers only)"
                Input(fnum94, i_unevepas)
                sFunction = "The number of rows or percent of tubes in the first pass"
                Input(fnum94, i_nr1)
                sFunction = "The number of rows or percent of tubes in the second pass"
                Input(fnum94, i_nr2)
                sFunction = "Use twisted tape insert? (Y/N)"
                Input(fnum94, i_tape)
                sFunction = "Length of tube in tube diameters per 180 degrees of twist"
                Input(fnum94, i_ytwist)
                sFunction = "Tape thickness"
                Input(fnum94, i_del)

            End If
            ' The common block read for either mode. It covers airside and tubeside multipliers
            ' and specified coefficients, fouling and blockage, curve-fit airside data, unit
            ' costs, accessory options and cost bases.
            sFunction = "Film coefficient multiplier (airside)"
            Input(fnum94, i_sfgh)
            sFunction = "Static pressure multiplier (airside)"
            Input(fnum94, i_sfgp)
            sFunction = "Specified film coefficient (bare surface basis ?airside)"
            Input(fnum94, i_zhob)
            sFunction = "Specified film coefficient (finned surface basis ?airside)"
            Input(fnum94, i_zhof)
            sFunction = "Airside fouling resistance (finned surface basis)"
            Input(fnum94, i_rfo)
            sFunction = "Fin-to-tube bond resistance at tube OD"
            Input(fnum94, i_rbond)
            sFunction = "Percent face area blocked to air flow"
            Input(fnum94, i_pctfab)
            sFunction = "Plenum height above tube bundle, ID fans only"
            Input(fnum94, i_plnhgt)
            sFunction = "Film coefficient multiplier (tubeside)"
            Input(fnum94, i_sfth)
            sFunction = "Pressure drop multiplier (tubeside)"
            Input(fnum94, i_sftp)
            sFunction = "Specified film coefficient (inside surface basis ?tubeside)"
            Input(fnum94, i_zhi)
            sFunction = "Maximum film coefficient  (inside surface basis ?tubeside)"
            Input(fnum94, i_zhimax)
            sFunction = "Condensing or boiling film coefficient  (inside surface basis ?tubeside)"
            Input(fnum94, i_zhci)
            sFunction = "Fouling layer thickness"
            Input(fnum94, i_flthk)
            sFunction = "Percent tubes blocked to tubeside flow"
            Input(fnum94, i_pctube)
            sFunction = "Curve fit airside data filename"
            Input(fnum94, i_aslib)
            sFunction = "Extended surface per unit length of tube"
            Input(fnum94, i_finsrf)
            sFunction = "Reference face velocity"
            Input(fnum94, i_vfr1)
            sFunction = "Film coefficient at face velocity  (finned surface basis)"
            Input(fnum94, i_hofr1)
            sFunction = "Static pressure per row at face velocity"
            Input(fnum94, i_spr1)
            sFunction = "Reference face velocity"
            Input(fnum94, i_vfr2)
            sFunction = "Film coefficient at face velocity #2 (finned surface basis)"
            Input(fnum94, i_hofr2)
            sFunction = "Static pressure per row at face velocity"
            Input(fnum94, i_spr2)
            sFunction = "Curve fit airside data filename"
            ' i_aslib appears twice in the sequence; this second read replaces the value taken
            ' earlier.
            Input(fnum94, i_aslib)
            sFunction = "Description of curve fit fin tube"
            Input(fnum94, i_tubedesc)
            sFunction = "CS tubing cost per unit weight"
            Input(fnum94, i_cstub_cst)
            sFunction = "SS tubing cost per unit weight"
            Input(fnum94, i_sstub_cst)
            sFunction = "Cu-Ni tubing cost per unit weight"
            Input(fnum94, i_cntub_cst)
            sFunction = "Ti tubing cost per unit weight"
            Input(fnum94, i_titub_cst)
            sFunction = "Adm tubing cost per unit weight"
            Input(fnum94, i_adtub_cst)
            sFunction = "Ni tubing cost per unit weight"
            Input(fnum94, i_nitub_cst)
            sFunction = "Cu tubing cost per unit weight"
            Input(fnum94, i_cutub_cst)
            sFunction = "CS header cost per unit weight"
            Input(fnum94, i_cshdr_cst)
            sFunction = "SS header cost per unit weight"
            Input(fnum94, i_sshdr_cst)
            sFunction = "Ni header cost per unit weight"
            Input(fnum94, i_nihdr_cst)
            sFunction = "Cu fin cost per unit weight"
            Input(fnum94, i_cufin_cst)
            sFunction = "Al fin cost per unit weight"
            Input(fnum94, i_alfin_cst)
            sFunction = "CS structural cost per unit weight"
            Input(fnum94, i_struc_cst)
            sFunction = "Bare tubing cost per unit length (overrides unit weight price)"
            Input(fnum94, i_baretub_cst)
            sFunction = "Bare tubing weight per unit length (overrides calculated value)"
            Input(fnum94, i_baretub_wgt)
            sFunction = "Finned tubing cost per unit length (overrides unit weight price)"
            Input(fnum94, i_fintub_cst)
            sFunction = "Finned tubing weight per unit length (overrides calculated value)"
            Input(fnum94, i_fintub_wgt)
            sFunction = "Cost of a 10 foot fan"
            Input(fnum94, i_fanunt_cst)
            sFunction = "Cost of motor per hp"
            Input(fnum94, i_mtrunt_cst)
            sFunction = "Cost of driver per fan"
            Input(fnum94, i_drvunt_cst)
            sFunction = "Cost of electrical material and hookup per fan"
            Input(fnum94, i_elecunt_cst)
            sFunction = "Louvres? (Y/N)"
            Input(fnum94, i_louvre)
            sFunction = "Hail screens? (Y/N)"
            Input(fnum94, i_hail)
            sFunction = "Bug screens? (Y/N)"
            Input(fnum94, i_bug)
            sFunction = "Steam coils? (Y/N)"
            Input(fnum94, i_steam)
            sFunction = "Louvre cost per unit face area"
            Input(fnum94, i_louvunt_cst)
            sFunction = "Hail screen cost per unit face area"
            Input(fnum94, i_hailunt_cst)
            sFunction = "Bug screen cost per unit face area"
            Input(fnum94, i_bugunt_cst)
            sFunction = "Steam coils cost per unit face area"
            Input(fnum94, i_stmunt_cst)
            sFunction = "Currency prices are entered in" '$ for US dollars, L for local
            ' Per the inline comment, i_cur marks the currency of the prices: "$" for US dollars,
            ' "L" for local.
            Input(fnum94, i_cur)
            sFunction = "Power of 10 to multiply tabled prices by"
            Input(fnum94, i_xpn)
            sFunction = "Weight basis"
            Input(fnum94, i_wgt)
            sFunction = "Length basis"
            Input(fnum94, i_lgn)
            sFunction = "Shop labor cost per manhour"
            Input(fnum94, i_lab_cst)
            sFunction = "Shop labor multiplier for shop efficiency"
            Input(fnum94, i_shopeff)
            sFunction = "Paint cost per unit weight of structral steel"
            Input(fnum94, i_paint_cst)
            sFunction = "Design value for header material stress"
            Input(fnum94, i_hdrstr)
            ' Reads up to 90 trailing lines into strArr(1) through strArr(90), so strArr needs an
            ' upper bound of at least 90. Once EOF is reached, the remaining slots are skipped and
            ' keep whatever they held before. A shorter file therefore leaves earlier contents in
            ' the high entries.
            For ii = 1 To 90
                If Not EOF(fnum94) Then
                    sFunction = "strArr" & CStr(ii)
                    strArr(ii) = LineInput(fnum94)
                End If
            Next
            ' Entries 2 to 5 are copied as raw text with no parsing.
            String2 = strArr(2)
            String3 = strArr(3)
            String4 = strArr(4)
            String5 = strArr(5)

            ' Val parses only the leading numeric part and yields 0 for non-numeric text, so "12.5
            ' psig" gives 12.5 and a blank line gives 0 rather than raising an error. The chosen
            ' indices fix which trailing line feeds each setting.
            dInletGaugePres = Val(strArr(68))
            dTubePitRD = Val(strArr(74))
            dFlRaAirSide = Val(strArr(78))
            dRatioHumidity = Val(strArr(80))
            sFluidNameOT = strArr(81)
            ' The OT fluid's vapor properties come as two sets. Entries 82 to 85 give the first
            ' (temperature, specific heat, viscosity, conductivity) and 87 to 90 give the second
            ' in the same order. A single molecular weight sits between them at 86.
            dTempOT_1 = Val(strArr(82))
            dTempOT_2 = Val(strArr(87))
            dSpHtVapOT_1 = Val(strArr(83))
            dSpHtVapOT_2 = Val(strArr(88))
            dViscVapOT_1 = Val(strArr(84))
            dViscVapOT_2 = Val(strArr(89))
            dThCoVapOT_1 = Val(strArr(85))
            dThCoVapOT_2 = Val(strArr(90))
            dMolWtVapOT = Val(strArr(86))


            ' Reaching this point means every read succeeded, so any message passed in is cleared.
            errorMsg = ""
            Exit Try
        Catch ex As Exception
            ' Any read error lands here, including a value that cannot be converted to its field's
            ' type or a read past end of file. The message then names the field from sFunction.
            functionReturnValue = -1
            If sFunction <> "" Then
                errorMsg = "error happened when reading the data ( " & sFunction & " ) from .aci file"
            End If
            Exit Try
        Finally
            ' Finally runs on both success and failure, so the file number is always released for
            ' the next FreeFile call.
            FileClose(fnum94)
        End Try
        ReadAciFile = functionReturnValue
    End Function

    ''' <summary>
    ''' Reads the hot-stream .hot file into class fields in a fixed order and returns 0 on success
    ''' or -1 on failure. errorMsg is cleared first, so an open failure returns -1 with an empty
    ''' message.
    ''' </summary>
    Public Function ReadHotFile(ByRef errorMsg As String) As Integer
        errorMsg = ""
        Dim fnum95 As Integer
        Dim functionReturnValue As Integer
        Dim sFunction As String = ""

        functionReturnValue = 0
        fnum95 = FreeFile()
        Try
            FileOpen(fnum95, m_filename_hot, OpenMode.Input)

            sFunction = "Code for units file is in: 2 for English, 1 for SI"
            ' units, WT, TIN and TOUT are all read before validation, so these four fields are
            ' overwritten even when the units code is then rejected.
            Input(fnum95, units)
            sFunction = "Total mass flowrate"
            Input(fnum95, WT)
            sFunction = "Inlet temperature"
            Input(fnum95, TIN)
            sFunction = "Outlet temperature"
            Input(fnum95, TOUT)
            ' Only codes 1, 2 or 3 are accepted. sFunction is cleared so that Catch keeps the
            ' specific message set here rather than replacing it. The thrown exception routes
            ' through Catch to return -1, and through Finally to close the file.
            If (units <> 1.0#) And (units <> 2.0#) And (units <> 3.0#) Then
                sFunction = ""
                errorMsg = ".hot file , the unit should be 1 ,2 or 3 "
                Throw New Exception()

            End If
            sFunction = "Superheated vapor duty (above dew point*)"
            ' The three zone duties read here are summed into QT once all reads finish.
            Input(fnum95, QV)
            sFunction = "Two phase region duty"
            Input(fnum95, QTP)
            sFunction = "Sub-cooled liquid duty (below bubble point*)"
            Input(fnum95, QL)
            'Read average latent heat
            sFunction = "Average latent heat"
            Input(fnum95, LH)
            'Read pseudo critical pressure of the stream
            sFunction = "Psuedo critical pressure of stream (absolute)"
            Input(fnum95, PCRIT)

            sFunction = "Enthalpy at hot end of two phase zone (= QT - QV)"
            ' Five points describe the two-phase zone from the hot end (QC1, dew point TC1) to the
            ' cold end (QC5, bubble point TC5). Each point has an enthalpy, a temperature and a
            ' vapor weight fraction, and the file must list them in this interleaved Q, T, Y
            ' order.
            Input(fnum95, QC1)
            sFunction = "Temp (dew point*) at hot end of two phase zone"
            Input(fnum95, TC1)
            sFunction = "Weight fraction vapor at TC1"
            Input(fnum95, YC1)
            sFunction = "2nd enthalpy point from hot end of two phase zone"
            Input(fnum95, QC2)
            sFunction = "2nd temperature point from hot end of two phase zone"
            Input(fnum95, TC2)
            sFunction = "Weight fraction vapor at TC2"
            Input(fnum95, YC2)
            sFunction = "3rd enthalpy point from hot end of two phase zone"
            Input(fnum95, QC3)
            sFunction = "3rd temperature point from hot end of two phase zone"
            Input(fnum95, TC3)
            sFunction = "Weight fraction vapor at TC3"
            Input(fnum95, YC3)
            sFunction = "4th enthalpy point from hot end of two phase zone"
            Input(fnum95, QC4)
            sFunction = "4th temperature point from hot end of two phase zone"
            Input(fnum95, TC4)
            sFunction = "Weight fraction vapor at TC4"
            Input(fnum95, YC4)
            sFunction = "Enthalpy at cold end of two phase zone (= QL)"
            Input(fnum95, QC5)
            sFunction = "Temp (bubble point*) at cold end of two phase zone"
            Input(fnum95, TC5)
            sFunction = "Weight fraction vapor at TC 5"
            Input(fnum95, YC5)

            sFunction = "Liquid reference temperature"
            ' The liquid has two full property points at reference temperatures TT1 and TT2, each
            ' with specific heat, viscosity, thermal conductivity and density in that order.
            Input(fnum95, TT1)
            sFunction = "Liquid specific heat at TT1"
            Input(fnum95, CC1)
            sFunction = "Liquid viscosity at TT1"
            Input(fnum95, UU1)
            sFunction = "Liquid thermal conductivity at TT1"
            Input(fnum95, KK1)
            sFunction = "Liquid density at TT1"
            Input(fnum95, RR1)

            sFunction = "Liquid reference temperature"
            Input(fnum95, TT2)
            sFunction = "Liquid specific heat at TT2"
            Input(fnum95, CC2)
            sFunction = "Liquid viscosity at TT2"
            Input(fnum95, UU2)
            sFunction = "Liquid thermal conductivity at TT2"
            Input(fnum95, KK2)
            sFunction = "Liquid density at TT2"
            Input(fnum95, RR2)

            sFunction = "Liquid reference temperature"
            ' A third liquid point carries only a temperature and a viscosity. The stream inlet
            ' pressure PP1 follows, which later feeds PressureOut.
            Input(fnum95, TT3)
            sFunction = "Liquid viscosity at TT3"
            Input(fnum95, UU3)
            sFunction = "Stream inlet pressure, absolute"
            Input(fnum95, PP1)

            sFunction = "Vapor reference temperature"
            ' The first vapor point at TT4 includes molecular weight, followed by the single
            ' average compressibility factor ZZ4 for the stream.
            Input(fnum95, TT4)
            sFunction = "Vapor specific heat at TT4"
            Input(fnum95, CC4)
            sFunction = "Vapor viscosity at TT4"
            Input(fnum95, UU4)
            sFunction = "Vapor thermal conductivity at TT4"
            Input(fnum95, KK4)
            sFunction = "Vapor molecular weight at TT4"
            Input(fnum95, MW4)
            sFunction = "Average compressibility factor"
            Input(fnum95, ZZ4)


            sFunction = "Vapor reference temperature"
            ' The second vapor point at TT5 fills CC5 through MW5 in the same order as the first,
            ' but has no compressibility entry.
            Input(fnum95, TT5)
            sFunction = "Vapor specific heat at TT4"
            Input(fnum95, CC5)
            sFunction = "Vapor viscosity at TT4"
            Input(fnum95, UU5)
            sFunction = "Vapor thermal conductivity at TT4"
            Input(fnum95, KK5)
            sFunction = "Vapor molecular weight at TT4"
            Input(fnum95, MW5)
            sFunction = "Allowable pressure drop for design case, estimated"
            Input(fnum95, PD)

            ' units has already been limited to 1, 2 or 3, so the conversion is exact; for
            ' example, 2.0 becomes 2.
            m_unit = CShort(units)
            ' Total duty is the sum of the three zones; for example, QV 120 + QTP 300 + QL 80
            ' gives QT 400.
            QT = QV + QTP + QL
            ' Outlet pressure is inlet pressure minus the allowed drop, in the file's pressure
            ' units; for example, PP1 150 and PD 5 give 145. There is no check, so a PD larger
            ' than PP1 yields a negative value.
            PressureOut = PP1 - PD

            errorMsg = ""
            Exit Try
        Catch ex As Exception
            ' Any read or conversion error, or the rejected units code, ends here with -1. A
            ' field-specific message is added only when sFunction is set.
            functionReturnValue = -1
            If sFunction <> "" Then
                errorMsg = "error happened when reading the data ( " & sFunction & " ) from .hot file"

            End If
            Exit Try
        Finally
            ' Finally closes fnum95 on every path, including the units-code rejection.
            FileClose(fnum95)

        End Try
        ReadHotFile = functionReturnValue
    End Function

End Class
