' Writes a report to the shared logger of STX input values that are zero, adding one fixed label
' line for each zero value it finds. Values are checked in a fixed order: hot side, then the cold
' side (the same fields with a "_cld" suffix), then exchanger, geometry, material and option
' fields. Each section gets a header even when none of its values are zero. m_objLogger must
' already hold a logger when the function is called. The Boolean result only tells whether the
' whole report was written without an exception, not whether any zero was found.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports DORLAZADatabaseServer
Imports System.Math
Imports DORLAZAInterfacesVB

Partial Public Class CStxFileConvertor

#Region "Functions"
    ''' <summary>
    ''' Returns True when every check and append completes. Any exception is caught and turns the
    ''' result into False. Lines appended before the exception stay in the log, so a False result
    ''' can come with a partial report. Nothing else in the class is changed; the function only
    ''' reads fields and writes to the logger.
    ''' </summary>
    Private Function LogCheckZeroInformation() As Boolean
        ' Starts as True so that reaching the end with no exception reports success; only the
        ' Catch block changes it.
        Dim blnResult As Boolean = True
        Try
            ' Every AppendNewLine below goes to m_objLogger. If m_objLogger is Nothing, the first
            ' member access throws a NullReferenceException, and the Catch returns False with
            ' nothing written.
            With m_objLogger
                .AppendNewLine("==================================================================== ")
                .AppendNewLine("Following items in STX have 0 value and are not transfered to HTFS+")
                .AppendNewLine(" ")
                .AppendNewLine("  ")

                '===================================HOT SIDE DATA=================================================
                .AppendNewLine("=== HOT SIDE DATA ===")
                .AppendNewLine("  ")
                ' Each If stands alone and writes one line only when its value equals exactly
                ' zero. For example, with WT = 0, PP1 = 5 and PD = 0, the hot section lists "Mass
                ' flow rate" and "Pressure  Drop" but not "Pressure  In".
                If WT = 0 Then
                    .AppendNewLine("[ Process ] --> Mass flow rate")
                End If
                If PP1 = 0 Then
                    .AppendNewLine("[ Process ] --> Pressure  In")
                End If
                If PD = 0 Then
                    .AppendNewLine("[ Process ] --> Pressure  Drop")
                End If
                ' The labels here do not name the fields uniquely. CC1, CC4, CC2 and CC5 all
                ' produce a "Specific heat" label, and the only difference is the capital or small
                ' "s". Viscosity, thermal conductivity, density and molecular weight lines repeat
                ' the same way, so a log line alone does not tell which field was zero.
                If CC1 = 0 Then
                    .AppendNewLine("[ Properties ] --> Specific heat")
                End If
                If UU1 = 0 Then
                    .AppendNewLine("[ Properties ] --> Viscosity")
                End If
                If KK1 = 0 Then
                    .AppendNewLine("[ Properties ] --> Therm. Cond.")
                End If
                If RR1 = 0 Then
                    .AppendNewLine("[ Properties ] --> Density")
                End If
                ' The suffix-4 group (CC4, UU4, KK4, MW4) has no density check. The suffix-1 group
                ' above it checks RR1 but has no molecular-weight check.
                If CC4 = 0 Then
                    .AppendNewLine("[ Properties ] --> specific heat")
                End If
                If UU4 = 0 Then
                    .AppendNewLine("[ Properties ] --> Viscosity")
                End If
                If KK4 = 0 Then
                    .AppendNewLine("[ Properties ] --> Therm. Cond.")
                End If
                If MW4 = 0 Then
                    .AppendNewLine("[ Properties ] --> Mol weight")
                End If

                '---------------------Specific Heat 11----------------------------------
                If CC2 = 0 Then
                    .AppendNewLine("[ Properties ] --> Specific heat")
                End If
                ' This second group uses suffixes 2 and 5 and follows the same order and the same
                ' label text as the suffix 1 and 4 group above. A zero in either group therefore
                ' writes identical text.
                If UU2 = 0 Then
                    .AppendNewLine("[ Properties ] --> Viscosity")
                End If
                If KK2 = 0 Then
                    .AppendNewLine("[ Properties ] --> Therm. Cond.")
                End If
                If RR2 = 0 Then
                    .AppendNewLine("[ Properties ] --> Density")
                End If
                If CC5 = 0 Then
                    .AppendNewLine("[ Properties ] --> specific heat")
                End If
                If UU5 = 0 Then
                    .AppendNewLine("[ Properties ] --> Viscosity")
                End If
                If KK5 = 0 Then
                    .AppendNewLine("[ Properties ] --> Therm. Cond.")
                End If
                If MW5 = 0 Then
                    .AppendNewLine("[ Properties ] --> Mol weight")
                End If

                '------------------------------Viscosity at a point------------
                If UU3 = 0 Then
                    ' UU3 is checked on its own. Its label has two spaces after the arrow, and the
                    ' cold-side UU3_cld line uses the same text.
                    .AppendNewLine("[ Properties ] -->  visc point")
                End If

                '--------------------------------------------------------------------COLD SIDE------------------------------------

                .AppendNewLine("  ")
                ' The cold-side section repeats the hot-side checks one for one on the "_cld"
                ' fields, in the same order and with the same labels. Any edit to one side's
                ' checks has to be mirrored here to keep the two lists matching.
                .AppendNewLine("=== COLD SIDE DATA ===")
                .AppendNewLine("  ")

                If WT_cld = 0 Then
                    .AppendNewLine("[ Process ] --> Mass flow rate")
                End If
                If PP1_cld = 0 Then
                    .AppendNewLine("[ Process ] --> Pressure  In")
                End If
                If PD_cld = 0 Then
                    ' This label is written as "[ Process]" without the space before the bracket,
                    ' so a text search for "[ Process ]" will not find it. The hot-side version
                    ' has the space.
                    .AppendNewLine("[ Process] --> Pressure  Drop")
                End If
                If CC1_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Specific heat")
                End If
                If UU1_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Viscosity")
                End If
                If KK1_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Therm. Cond.")
                End If
                If RR1_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Density")
                End If
                If CC4_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> specific heat")
                End If
                If UU4_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Viscosity")
                End If
                If KK4_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Therm. Cond.")
                End If

                If MW4_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Mol weight")
                End If

                '---------------------Specific Heat 11----------------------------------
                If CC2_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Specific heat")
                End If
                If UU2_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Viscosity")
                End If
                If KK2_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Therm. Cond.")
                End If
                If RR2_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Density")
                End If
                If CC5_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> specific heat")
                End If
                If UU5_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Viscosity")
                End If
                If KK5_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Therm. Cond.")
                End If

                If MW5_cld = 0 Then
                    .AppendNewLine("[ Properties ] --> Mol weight")
                End If
                '------------------------------Viscosity at a point------------
                If UU3_cld = 0 Then
                    .AppendNewLine("[ Properties ] -->  visc point")
                End If

                '--------------------------------------------------------------OTHER DATA------------------------------
                .AppendNewLine("  ")
                ' The remaining checks are not split by side. Their labels carry the section tags
                ' "[ Exchanger ]", "[ Geometry ]", "[ Mat_Bud ]", "[ Option 1 ]" and "[ Option 2
                ' ]", which follow the comment headings in the code.
                .AppendNewLine("=== OTHER DATA ===")
                .AppendNewLine("  ")

                If maxdia = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Maximum shell  i.d")
                End If
                If maxbp = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Maximum baffle space")
                End If
                If maxss = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Maximum shells  series")
                End If
                If maxsp = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Maximum shells  parallel")
                End If
                If minss = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Shells ser.")
                End If
                If minsp = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Shell Par.")
                End If
                If mintp = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Tube Pass.")
                End If
                If tubel = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Tube length")
                End If
                If tod = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Tube o.d")
                End If
                If thk = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Tube thick.")
                End If
                If pitch = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Tube pitch")
                End If
                ' hotdp and clddp both write the same "[ Exchanger ] --> Pressure" line. When both
                ' are zero, two identical lines appear, and a single such line does not show which
                ' of the two it came from.
                If hotdp = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Pressure")
                End If
                If clddp = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Pressure")
                End If
                ' bc is tested here and again under the DESCRIPTION heading, so a zero bc writes
                ' two lines. The second one has an extra space after the arrow.
                If bc = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Baffle cut")
                End If
                If nts = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Number of tubes/shell")
                End If
                If cbp = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Central baffle space")
                End If
                If ibp = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Inlet baffle space")
                End If
                If obp = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Outlet baffle space")
                End If
                If cidia = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Chan inlet noz dia")
                End If
                If codia = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Chan outlet noz dia")
                End If
                If sidia = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Shell inlet noz  dia")
                End If
                If sodia = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Shell outlet noz  dia")
                End If
                If sid = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Shell inside diameter")
                End If
                If dsotl = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Bundle-shell clearance")
                End If

                'DESCRIPTION 
                If bc = 0 Then
                    .AppendNewLine("[ Exchanger ] -->  Baffle cut")
                End If
                If nin = 0 Then
                    .AppendNewLine("[ Exchanger ] --> No. Inlet noz")
                End If
                If non = 0 Then
                    .AppendNewLine("[ Exchanger ] --> No. Out noz")
                End If
                If kdia = 0 Then
                    .AppendNewLine("[ Exchanger ] --> Kettle inside diameter")
                End If

                'HTFS+ GEOMETRY
                If bsclr = 0 Then
                    ' The geometry labels "Baffle -shell" and "Tube - baffle" are written exactly
                    ' as shown. They sit apart from dsotl, which has its own "Bundle-shell
                    ' clearance" line in the exchanger group.
                    .AppendNewLine("[ Geometry ] --> Baffle -shell")
                End If
                If tbclr = 0 Then
                    .AppendNewLine("[ Geometry ] --> Tube - baffle")
                End If
                If bafthk = 0 Then
                    .AppendNewLine("[ Geometry ] --> Baffle thickness")
                End If
                If TubesheetThk = 0 Then
                    .AppendNewLine("[ Geometry ] --> Tubesheet thickness")
                End If

                If VapBeltAreaIN = 0 Then
                    .AppendNewLine("[ Geometry ] --> Distributor belt, shell area inlet")
                End If

                If VapBeltAreaOut = 0 Then
                    .AppendNewLine("[ Geometry ] --> Distributor belt, shell area outlet")
                End If

                If dti = 0 Then
                    .AppendNewLine("[ Geometry ] --> Tube inner diameter")
                End If

                If deq = 0 Then
                    .AppendNewLine("[ Geometry ] --> Equivalent diameter")
                End If

                If SURF = 0 Then
                    .AppendNewLine("[ Geometry ] --> External surface/unit length")
                End If

                If finthk = 0 Then
                    .AppendNewLine("[ Geometry ] --> Fin thickness")
                End If

                'HTFS+ MATERIAL FIELDS
                If tubek = 0 Then
                    .AppendNewLine("[ Mat_Bud ] --> Tube therm cond.")
                End If
                If tubden = 0 Then
                    .AppendNewLine("[ Mat_Bud ] --> Tube  density")
                End If
                If tubmod = 0 Then
                    .AppendNewLine("[ Mat_Bud ] --> Tube modulus")
                End If

                'OPTION
                If sfpdss = 0 Then
                    .AppendNewLine("[ Option 1 ] --> Pressure drop multiplier, shell side")
                End If
                If sfpdts = 0 Then
                    .AppendNewLine("[ Option 1 ] --> Pressure drop multiplier, tube side")
                End If

                ' hotfl = "S" only decides the order of the multiplier lines. The same lines
                ' appear either way. A zero multiplier always writes three lines (liquid,
                ' two-phase and vapor), because one value is reported for all three. For example,
                ' with hotfl = "S" and both multipliers zero, the three shell lines come first and
                ' then the three tube lines. For any other hotfl value, the tube lines come first.
                If hotfl = "S" Then
                    If ssmult = 0 Then
                        .AppendNewLine("[ Option 1 ] --> Liquid heat transfer coefficient multiplier, shell side")
                        .AppendNewLine("[ Option 1 ] --> Two phase heat transfer coefficient multiplier, shell side")
                        .AppendNewLine("[ Option 1 ] --> Vapor heat transfer coefficient multiplier, shell side")
                    End If

                    If tsmult = 0 Then
                        .AppendNewLine("[ Option 1 ] --> Liquid heat transfer coefficient multiplier, tube side")
                        .AppendNewLine("[ Option 1 ] --> Two phase heat transfer coefficient multiplier, tube side")
                        .AppendNewLine("[ Option 1 ] --> Vapor heat transfer coefficient multiplier, tube side")
                    End If

                Else
                    If tsmult = 0 Then
                        .AppendNewLine("[ Option 1 ] --> Liquid heat transfer coefficient multiplier, tube side")
                        .AppendNewLine("[ Option 1 ] --> Two phase heat transfer coefficient multiplier, tube side")
                        .AppendNewLine("[ Option 1 ] --> Vapor heat transfer coefficient multiplier, tube side")
                    End If

                    If ssmult = 0 Then
                        .AppendNewLine("[ Option 1 ] --> Liquid heat transfer coefficient multiplier, shell side")
                        .AppendNewLine("[ Option 1 ] --> Two phase heat transfer coefficient multiplier, shell side")
                        .AppendNewLine("[ Option 1 ] --> Vapor heat transfer coefficient multiplier, shell side")
                    End If
                End If
                ' yTwist and TapeThk are checked last and are not tied to hotfl. Each one writes
                ' its line whenever it is zero.
                If yTwist = 0 Then
                    .AppendNewLine("[ Option 2 ] --> Twist ratio")
                End If

                If TapeThk = 0 Then
                    .AppendNewLine("[ Option 2 ] --> Tape Thickness")
                End If

            End With
        Catch ex As Exception
            ' The exception itself is not recorded. The log ends wherever the failing append
            ' stopped, and the caller learns of the failure only through the False result.
            blnResult = False
        End Try
        ' Assigning to the function name sets the return value. blnResult is True unless the Catch
        ' ran.
        LogCheckZeroInformation = blnResult
    End Function

#End Region

End Class
