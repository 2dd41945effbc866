' Copies the converter's class-level input fields into the named Scalars and Arrays of the
' application object. Letter codes become integer choices, while numbers and text pass through as
' given. Each write first puts the target's name in strHtfsVariableName, then sets its value and
' sets its Source to 1, so that name also serves as the error report. Numeric inputs equal to zero
' are skipped and leave their target untouched. The function returns 0 with an empty errorMsg on
' success; on any exception it returns -1 with errorMsg naming the target being written, and
' earlier writes stay in place.
Option Strict Off
Option Explicit On

Imports System.Environment
Imports ATVDataServer
Imports ATVInterfacesVB

Partial Public Class CStxFileConvertor

    ''' <summary>
    ''' ObjApp and objUnitConverter are typed Object, and Option Strict is Off, so Scalars(name) and
    ''' Arrays(name) are late-bound calls resolved at run time. A failing name is only found when
    ''' its line runs, and the Catch below handles it. strHtfsVariableName is ByRef, so after a
    ''' successful run the caller sees the last target written, "UbendNozLoc".
    ''' </summary>
    Private Function Special_Code_No_Unit(ByRef ObjApp As Object, ByRef objUnitConverter As Object, ByRef strHtfsVariableName As String, ByRef errorMsg As String) As Integer

        Dim frontChar, shellChar As String
        Dim rearChar As String

        ' 0 is the success result; only the Catch changes it, to -1.
        Special_Code_No_Unit = 0

        Try

            ' The name is assigned before each access so that the Catch can report it. The des
            ' mapping is D to 1, R to 2 and E to 3; any other value leaves Value unchanged, but
            ' Source is still set on the next line.
            strHtfsVariableName = "TascProgMode"

            If des = "D" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf des = "R" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            ElseIf des = "E" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 3
            End If
            ' Source is set to 1 for every choice field in this method, whether or not a branch
            ' above assigned a value.
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "TubeType"                                                                                 ' Tube type choice

            ' The ttyp mapping is P to 1, W to 2 and F to 3; W and F also set TubeFinDen, to 19
            ' and 30 respectively.
            If ttyp = "P" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf ttyp = "W" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
                strHtfsVariableName = "TubeFinDen"
                ' The parameterized Value takes the "#/in" unit string, so 19 is given in that
                ' unit rather than through ValuePureSI.
                ObjApp.Scalars(strHtfsVariableName).Value("#/in") = 19
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            ElseIf ttyp = "F" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 3
                strHtfsVariableName = "TubeFinDen"
                ObjApp.Scalars(strHtfsVariableName).Value("#/in") = 30
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If
            ' The W and F branches left the name pointing at TubeFinDen. Without this reset,
            ' TubeType would get no Source, and TubeFinDen's Source would be set twice.
            strHtfsVariableName = "TubeType"
            ObjApp.Scalars(strHtfsVariableName).Source = 1
            strHtfsVariableName = "BafType"

            ' The baftyp mapping is S to 1, D to 2, N to 1 (also setting TubesInBafWindow to 2)
            ' and B to 4; G and T assign no Value, but BafType still gets Source 1.
            If baftyp = "S" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf baftyp = "D" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            ElseIf baftyp = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
                strHtfsVariableName = "TubesInBafWindow"
                ObjApp.Scalars(strHtfsVariableName).Value = 2
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            ElseIf baftyp = "B" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 4
            ElseIf baftyp = "G" Then
            ElseIf baftyp = "T" Then
            End If
            ' The same reset as for TubeType, needed after the N branch retargeted the name.
            strHtfsVariableName = "BafType"
            ObjApp.Scalars(strHtfsVariableName).Source = 1
            strHtfsVariableName = "CleanLaneAlignment"

            ' The clanes mapping is Y to 1 and N to 2; other values leave Value as it was.
            If clanes = "Y" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf clanes = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1
            strHtfsVariableName = "TubeCntDegrSymm"
            ' The symm mapping is Y to 1 and N to 3; this block never produces 2.
            If symm = "Y" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf symm = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 3
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1
            strHtfsVariableName = "NozLocOnShlSide"

            ' The SAME mapping runs opposite to the Y/N fields above: Y gives 2 and N gives 1.
            If SAME = "Y" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            ElseIf SAME = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "LocFluidHS"
            ' The hotfl mapping is S to 1 and T to 2; hotfl also decides, further down, which side
            ' receives ssmult and tsmult.
            If hotfl = "S" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf hotfl = "T" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "Heading"
            ' Heading rows 1 to 5 are filled as text through szValuesPureSI. Source takes two
            ' indices here: the row number, then 1.
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = "Company:" & String3
            ObjApp.Arrays(strHtfsVariableName).Source(1, 1) = 1

            strHtfsVariableName = "Heading"
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(2) = "Location:" & String5
            ObjApp.Arrays(strHtfsVariableName).Source(2, 1) = 1

            strHtfsVariableName = "Heading"
            ' The run of spaces inside the literal keeps two labels on one row; String7 is
            ' appended after the second label.
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(3) = _
                "Service of unit:                       Our reference:" & String7
            ObjApp.Arrays(strHtfsVariableName).Source(3, 1) = 1

            strHtfsVariableName = "Heading"
            ' item and job are joined into the text as they stand. A null or numeric value becomes part
            ' of the heading string.
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(4) = "Item No.:" & item & "     Your reference:"
            ObjApp.Arrays(strHtfsVariableName).Source(4, 1) = 1


            strHtfsVariableName = "Heading"
            ' For example, String8 "X", String9 "2" and job "7" give "Date: X            Rev No.:
            ' 2            Job No.:7".
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(5) = "Date: " & String8 & "            Rev No.: " & String9 & "            Job No.:" & job
            ObjApp.Arrays(strHtfsVariableName).Source(5, 1) = 1

            strHtfsVariableName = "Remarks"
            ' Remark rows 1 to 3 take String46, String47 and String48 unchanged.
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = String46
            ObjApp.Arrays(strHtfsVariableName).Source(1, 1) = 1

            strHtfsVariableName = "Remarks"
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(2) = String47
            ObjApp.Arrays(strHtfsVariableName).Source(2, 1) = 1

            strHtfsVariableName = "Remarks"
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(3) = String48
            ObjApp.Arrays(strHtfsVariableName).Source(3, 1) = 1


            strHtfsVariableName = "FluidNamHS"
            ' The fluid names go in as text through ValuePureSI, like the heading rows.
            ObjApp.Scalars(strHtfsVariableName).ValuePureSI = hotname
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "FluidNamCS"
            ObjApp.Scalars(strHtfsVariableName).ValuePureSI = cldname
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "VapFrcInHS"
            ' The hot side takes YC1 as inlet and YC5 as outlet. The cold side reverses the
            ' pairing, with YC5_cld as inlet and YC1_cld as outlet.
            ObjApp.Scalars(strHtfsVariableName).ValuePureSI = YC1
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "VapFrcOutHS"
            ObjApp.Scalars(strHtfsVariableName).ValuePureSI = YC5
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "VapFrcInCS"
            ObjApp.Scalars(strHtfsVariableName).ValuePureSI = YC5_cld
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "VapFrcOutCS"
            ObjApp.Scalars(strHtfsVariableName).ValuePureSI = YC1_cld
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "DBToBeUsedCS"
            ' Both sides get the fixed choice 4, whatever the input.
            ObjApp.Scalars(strHtfsVariableName).Value = 4
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "DBToBeUsedHS"
            ObjApp.Scalars(strHtfsVariableName).Value = 4
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            ' The nonzero guard treats 0 as "no value": the target gets neither Value nor Source
            ' and keeps whatever ObjApp already held. For example, mintp 0 leaves TubePassNum
            ' alone, while mintp 4 writes 4.
            If mintp <> 0 Then
                strHtfsVariableName = "TubePassNum"
                ObjApp.Scalars(strHtfsVariableName).Value = mintp
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If


            ' The same zero guard applies to sfpdss and sfpdts; each is checked on its own.
            If sfpdss <> 0 Then
                strHtfsVariableName = "PrDrMultHS"
                ObjApp.Scalars(strHtfsVariableName).Value = sfpdss
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            If sfpdts <> 0 Then
                strHtfsVariableName = "PrDrMultCS"
                ObjApp.Scalars(strHtfsVariableName).Value = sfpdts
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            If nts <> 0 Then
                strHtfsVariableName = "TubeNum"
                ObjApp.Scalars(strHtfsVariableName).Value = nts
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            strHtfsVariableName = "ExchPosi"
            ' The horver mapping is H to 1 and V to 2; any other value still gets Source 1.
            If horver = "H" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf horver = "V" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            If minss <> 0 Then
                strHtfsVariableName = "ShlSerNum"
                ObjApp.Scalars(strHtfsVariableName).Value = minss
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            If minsp <> 0 Then
                strHtfsVariableName = "ShlParNum"
                ObjApp.Scalars(strHtfsVariableName).Value = minsp
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            ' tla is copied unconditionally, with no translation and no zero guard, so 0 is passed
            ' on as given.
            strHtfsVariableName = "TubePattern"
            ObjApp.Scalars(strHtfsVariableName).Value = tla
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            If bc <> 0 Then
                strHtfsVariableName = "BafCutPerc"
                ObjApp.Scalars(strHtfsVariableName).Value = bc
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If


            ' The two NozNumSS elements are written independently: nin into element 1 and non into
            ' element 2. With nin 2 and non 0, only element 1 and Source(1, 1) change.
            If nin <> 0 Then
                strHtfsVariableName = "NozNumSS"
                ObjApp.Arrays(strHtfsVariableName).Values(1) = nin
                ObjApp.Arrays(strHtfsVariableName).Source(1, 1) = 1
            End If

            If non <> 0 Then
                strHtfsVariableName = "NozNumSS"
                ObjApp.Arrays(strHtfsVariableName).Values(2) = non
                ObjApp.Arrays(strHtfsVariableName).Source(2, 1) = 1
            End If

            If maxss <> 0 Then
                strHtfsVariableName = "ShlSerMax"
                ObjApp.Scalars(strHtfsVariableName).Value = maxss
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            If maxsp <> 0 Then
                strHtfsVariableName = "ShlParMax"
                ObjApp.Scalars(strHtfsVariableName).Value = maxsp
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If


            strHtfsVariableName = "BafOrie"
            ' Source is set inside the H and V branches and again after the block. An input of
            ' "45" or any unlisted value therefore leaves Value unchanged but still sets Source to
            ' 1.
            If bcvh = "H" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1    ' The baffles are cut horizontally
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            ElseIf bcvh = "V" Then         ' The baffles are cut vertically
                ObjApp.Scalars(strHtfsVariableName).Value = 2
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            ElseIf bcvh = "45" Then                                        ' The baffles are cut at an angle.

            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1
            strHtfsVariableName = "CylMtlHS"
            ' The material codes CS to 1 and SS to 6 are shared by CylMtlHS (from chmat), CylMtlCS
            ' (from shmat), TubeMtl and TshMtl.
            If chmat = "CS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf chmat = "SS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 6
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "CylMtlCS"
            If shmat = "CS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf shmat = "SS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 6
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1


            strHtfsVariableName = "TubeMtl"
            ' tubmat also accepts CN (25), TI (24), AD (31) and CU (36). tsmat below accepts CN,
            ' TI and NB (28) but not AD or CU, so AD in tsmat leaves TshMtl's Value unchanged.
            If tubmat = "CS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf tubmat = "SS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 6
            ElseIf tubmat = "CN" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 25
            ElseIf tubmat = "TI" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 24
            ElseIf tubmat = "AD" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 31
            ElseIf tubmat = "CU" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 36

            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1
            strHtfsVariableName = "TshMtl"
            If tsmat = "CS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf tsmat = "SS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 6
            ElseIf tsmat = "CN" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 25
            ElseIf tsmat = "TI" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 24
            ElseIf tsmat = "NB" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 28
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            ' tema is read as three letters: front head, shell, rear head. Left and Mid return an
            ' empty string when tema is shorter, so each missing letter falls to its Else default.
            ' An empty tema gives front 1, shell 2, rear 2.
            frontChar = Left(tema, 1)
            strHtfsVariableName = "HdFrType"
            If frontChar = "A" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf frontChar = "B" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            ElseIf frontChar = "C" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 3
            ElseIf frontChar = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 4
            ElseIf frontChar = "D" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 5
            Else
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            shellChar = Mid(tema, 2, 1)
            strHtfsVariableName = "ShlType"
            If shellChar = "E" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf shellChar = "F" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            ElseIf shellChar = "G" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 3
            ElseIf shellChar = "H" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 4
            ElseIf shellChar = "J" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 5
            ElseIf shellChar = "K" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 6
            ElseIf shellChar = "X" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 7
            ElseIf shellChar = "I" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 8
            Else
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            rearChar = Mid(tema, 3, 1)
            strHtfsVariableName = "HdReType"
            If rearChar = "L" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf rearChar = "M" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            ElseIf rearChar = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 3
            ElseIf rearChar = "P" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 4
            ElseIf rearChar = "S" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 5
            ElseIf rearChar = "T" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 6
            ElseIf rearChar = "U" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 7
            ElseIf rearChar = "W" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 8
            Else
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            ' With hotfl "S", ssmult goes to the HS multipliers and tsmult to the CS multipliers.
            ' Any other hotfl, including "T" or empty, swaps them. For example, hotfl "T", ssmult
            ' 1.2 and tsmult 0 set all three CS multipliers to 1.2 and leave HS untouched.
            If hotfl = "S" Then
                ' Each multiplier is copied to all three phase fields (Liq, 2Ph and Vap), and only
                ' when it is nonzero.
                If ssmult <> 0 Then
                    strHtfsVariableName = "HTCMultLiqHS"
                    ObjApp.Scalars(strHtfsVariableName).Value = ssmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1

                    strHtfsVariableName = "HTCMult2PhHS"
                    ObjApp.Scalars(strHtfsVariableName).Value = ssmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1

                    strHtfsVariableName = "HTCMultVapHS"
                    ObjApp.Scalars(strHtfsVariableName).Value = ssmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1
                End If

                If tsmult <> 0 Then
                    strHtfsVariableName = "HTCMultLiqCS"
                    ObjApp.Scalars(strHtfsVariableName).Value = tsmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1

                    strHtfsVariableName = "HTCMult2PhCS"
                    ObjApp.Scalars(strHtfsVariableName).Value = tsmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1

                    strHtfsVariableName = "HTCMultVapCS"
                    ObjApp.Scalars(strHtfsVariableName).Value = tsmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1
                End If

            Else


                If tsmult <> 0 Then

                    strHtfsVariableName = "HTCMultLiqHS"
                    ObjApp.Scalars(strHtfsVariableName).Value = tsmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1

                    strHtfsVariableName = "HTCMult2PhHS"
                    ObjApp.Scalars(strHtfsVariableName).Value = tsmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1


                    strHtfsVariableName = "HTCMultVapHS"
                    ObjApp.Scalars(strHtfsVariableName).Value = tsmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1

                End If

                If ssmult <> 0 Then

                    strHtfsVariableName = "HTCMultLiqCS"
                    ObjApp.Scalars(strHtfsVariableName).Value = ssmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1


                    strHtfsVariableName = "HTCMult2PhCS"
                    ObjApp.Scalars(strHtfsVariableName).Value = ssmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1


                    strHtfsVariableName = "HTCMultVapCS"
                    ObjApp.Scalars(strHtfsVariableName).Value = ssmult
                    ObjApp.Scalars(strHtfsVariableName).Source = 1

                End If
            End If

            strHtfsVariableName = "TubeInsertType"
            ' The Tape mapping is Y to 2 and N to 1; other values leave Value unchanged.
            If Tape = "Y" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            ElseIf Tape = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "ImpProtType"
            ' There is no N branch here: any imppl other than "Y", including empty, gives 5.
            If imppl = "Y" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            Else
                ObjApp.Scalars(strHtfsVariableName).Value = 5
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1
            strHtfsVariableName = "UbendNozLoc"

            ' The result is 1 only when both onbub and inbub are "N"; any other pair, such as "N"
            ' and "Y", gives 3.
            If onbub = "N" And inbub = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            Else
                ObjApp.Scalars(strHtfsVariableName).Value = 3
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            ' errorMsg is set on both paths: cleared here once every write has gone through, or
            ' given the failing name in the Catch.
            errorMsg = ""

        Catch Excep As Exception

            ' strHtfsVariableName still holds the target whose access threw, because each block
            ' assigns the name first. The exception's own details are dropped. Targets written
            ' earlier are not undone, and later targets are never reached. For example, if the
            ' TubeMtl write throws, errorMsg becomes "TubeMtl" and the function returns -1.
            errorMsg = strHtfsVariableName
            Special_Code_No_Unit = -1

        End Try

    End Function


End Class
