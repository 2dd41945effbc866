' Writes the header and a fixed catalogue of "no match in HTFS+" items into the conversion log
' held by m_objLogger. LogMainInformation writes every line in one pass, in order: a dated banner,
' the source file with a version label, the target file with ATVService_Version_Number, then hot
' side, cold side and other sections. Most entries are constant text, but a few depend on
' class-level fields shared across this partial class (s_ver_1 to s_ver_4, UU1, UU2, UU4, UU5,
' baftyp, ttyp, fixtp, vapblts, Tape), so the log reflects whatever those fields hold at call
' time. The method then calls LogCheckZeroInformation and reports any exception only as a False
' result.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.IO
Imports aspenHTRI.ATVServiceLib
Imports ATVInterfacesVB

Partial Public Class CStxFileConvertor

    ''' <summary>
    ''' Returns True only when every append and the later LogCheckZeroInformation call finish
    ''' without throwing. The ByRef parameters are only read here, so the caller's strings are left
    ''' as they were.
    ''' </summary>
    Private Function LogMainInformation(ByRef StiFileName As String, ByRef EdrFileName As String) As Boolean
        ' Starts as True; only the Catch block changes it, so a False result always means an
        ' exception occurred somewhere in the Try.
        Dim logstatus As Boolean = True
        Try
            ' Every dotted AppendNewLine call below goes to m_objLogger. If it is Nothing, the
            ' first append throws, and the method returns False with nothing written.
            With m_objLogger

                ' Now() is joined to the text implicitly, which Option Strict Off allows, so the
                ' date text follows the current culture's date format.
                .AppendNewLine("BelneLia,File Converter For HTFS+ ,Date: " + Now())

                ' Markers are tested from s_ver_4 down to s_ver_1 and the first match wins, so when
                ' several are set the s_ver_4 label takes precedence. Each matched marker writes
                ' the label shown in its branch, for example s_ver_2 equal to "#Version 3.1" logs
                ' "3.1.56". When none match, "#Version 3.0.55" is written.
                If s_ver_4 = "#Version 3.5.0" Then
                    .AppendNewLine("From : " + StiFileName + ", STX #Version 3.6")
                ElseIf s_ver_3 = "#Version 3.1.56" Then
                    .AppendNewLine("From : " + StiFileName + ", STX #Version 3.5.0")
                ElseIf s_ver_2 = "#Version 3.1" Then
                    .AppendNewLine("From : " + StiFileName + ", STX #Version 3.1.56")
                ElseIf s_ver_1 = "#Version 3.0.55" Then
                    .AppendNewLine("From : " + StiFileName + ", STX #Version 3.1")
                Else
                    ' In this fallback branch, no comma or "STX" label separates the file name
                    ' from the version text, so the two run together in the log.
                    .AppendNewLine("From : " + StiFileName + "#Version 3.0.55")
                End If
                ' The target version comes from ATVService_Version_Number, not from anything read
                ' out of the STX input, so it is the same for every converted file.
                .AppendNewLine("To: " + EdrFileName + ", HTFS+ Version: " + ATVService_Version_Number)
                .AppendNewLine(" ")
                ' Apart from the guarded lines further down, the items in this list are written
                ' for every conversion, whatever the input holds.
                .AppendNewLine("Following items in STX  have no match in HTFS+  ")
                .AppendNewLine("  ")
                .AppendNewLine("=== HOT SIDE UNMATCHED DATA ===")
                .AppendNewLine("  ")
                .AppendNewLine("[Process] --> Duty:(Vapor)")
                .AppendNewLine("[Process] --> Duty:(Two phase)")
                .AppendNewLine("[Process] --> Duty:(Liquid)")
                .AppendNewLine("[Process] --> Duty:(Total)")
                .AppendNewLine("[Process] --> Dew point")
                .AppendNewLine("[Process] --> bubble point")
                .AppendNewLine("[Properties] --> Compr.")
                .AppendNewLine("[Properties] --> Lat.heat(Compr./Lat.heat)")
                ' UU1 and UU2 each add the same liquid viscosity line. For example, UU1 = 0 and
                ' UU2 = 5 gives one line, and both at 0 gives the same line twice. UU3 is not
                ' checked here.
                If UU1 = 0 Then
                    .AppendNewLine("[Properties] --> Hot side liquid viscosity missing")
                End If
                If UU2 = 0 Then
                    .AppendNewLine("[Properties] --> Hot side liquid viscosity missing")
                End If
                ' This is the same pattern for vapor: UU4 and UU5 each add one identical line when
                ' zero, so the line appears zero, one or two times.
                If UU4 = 0 Then
                    .AppendNewLine("[Properties] --> Hot side vapor viscosity missing")
                End If
                If UU5 = 0 Then
                    .AppendNewLine("[Properties] --> Hot side vapor viscosity missing")
                End If
                ' Duty entries cover indices 0 through 4, with Duty, Temp. and Vap.Frac. for each,
                ' giving 15 fixed lines; the cold side repeats the same block.
                .AppendNewLine("[Duty] --> Duty(0)")
                .AppendNewLine("[Duty] --> Temp.(0)")
                .AppendNewLine("[Duty] --> Vap.Frac.(0)")
                .AppendNewLine("[Duty] --> Duty(1)")
                .AppendNewLine("[Duty] --> Temp.(1)")
                .AppendNewLine("[Duty] --> Vap.Frac.(1)")
                .AppendNewLine("[Duty] --> Duty(2)")
                .AppendNewLine("[Duty] --> Temp.(2)")
                .AppendNewLine("[Duty] --> Vap.Frac.(2)")
                .AppendNewLine("[Duty] --> Duty(3)")
                .AppendNewLine("[Duty] --> Temp.(3)")
                .AppendNewLine("[Duty] --> Vap.Frac.(3)")
                .AppendNewLine("[Duty] --> Duty(4)")
                .AppendNewLine("[Duty] --> Temp.(4)")
                .AppendNewLine("[Duty] --> Vap.Frac.(4)")
                .AppendNewLine("[Option 1] --> Maximum film coefficient")
                .AppendNewLine("[Option 1] --> Condensing film coefficient")
                .AppendNewLine("[Option 1] --> %Flow area blockage,fouling")
                .AppendNewLine("  ")
                .AppendNewLine("=== COLD SIDE UNMATCHED DATA ===")
                .AppendNewLine("  ")
                .AppendNewLine("[Process] --> Duty:(Vapor)")
                .AppendNewLine("[Process] --> Duty:(Two phase)")
                .AppendNewLine("[Process] --> Duty:(Liquid)")
                .AppendNewLine("[Process] --> Duty:(Total)")
                .AppendNewLine("[Process] --> Dew point")
                .AppendNewLine("[Process] --> bubble point")
                .AppendNewLine("[Properties] --> Compr.")
                .AppendNewLine("[Properties] --> Lat.heat(Compr./Lat.heat)")

                ' The cold side lists these two property items, which the hot side does not. It
                ' also has no viscosity checks, so every cold side line is unconditional.
                .AppendNewLine("[Properties] --> Psuedo critical pressure of stream")
                .AppendNewLine("[Properties] --> BP Slope")

                .AppendNewLine("[Duty] --> Duty(0)")
                .AppendNewLine("[Duty] --> Temp.(0)")
                .AppendNewLine("[Duty] --> Vap.Frac.(0)")
                .AppendNewLine("[Duty] --> Duty(1)")
                .AppendNewLine("[Duty] --> Temp.(1)")
                .AppendNewLine("[Duty] --> Vap.Frac.(1)")
                .AppendNewLine("[Duty] --> Duty(2)")
                .AppendNewLine("[Duty] --> Temp.(2)")
                .AppendNewLine("[Duty] --> Vap.Frac.(2)")
                .AppendNewLine("[Duty] --> Duty(3 )")
                .AppendNewLine("[Duty] --> Temp.(3)")
                .AppendNewLine("[Duty] --> Vap.Frac.(3)")
                .AppendNewLine("[Duty] --> Duty(4)")
                .AppendNewLine("[Duty] --> Temp.(4)")
                .AppendNewLine("[Duty] --> Vap.Frac.(4)")
                .AppendNewLine("[Option 1] --> Maximum film coefficient")
                .AppendNewLine("[Option 1] --> Condensing film coefficient")
                .AppendNewLine("[Option 1] --> %Flow area blockage,fouling")
                .AppendNewLine("  ")

                ' The blank lines around the section titles only space out the log; the rest of
                ' the method emits the "other" items.
                .AppendNewLine("=== OTHER UNMATCHED DATA ===")
                .AppendNewLine("  ")
                .AppendNewLine("[Exchanger] --> Case description")
                .AppendNewLine("[Exchanger] --> Max overall U-value")
                .AppendNewLine("[Exchanger] --> Fix tube passes?")
                .AppendNewLine("[Exchanger] --> Fix baffle spacing? ")

                ' Only "G" and "T" produce a baffle line. Any other value of baftyp, including an
                ' empty string, adds nothing, and at most one of the two lines can appear.
                If baftyp = "G" Then
                    .AppendNewLine("[Exchanger] --> Grid baffle")
                ElseIf baftyp = "T" Then
                    .AppendNewLine("[Exchanger] --> Triple Segmental ")
                End If

                ' A ttyp value of "S" adds one line; any other value adds nothing.
                If ttyp = "S" Then
                    .AppendNewLine("[Exchanger] --> User Specified ")
                End If
                ' A fixtp value of "N" adds the "Not Fixed tube pass" line. The fixed "Fix tube
                ' passes?" entry above is written either way.
                If fixtp = "N" Then
                    .AppendNewLine("[Exchanger] --> Not Fixed tube pass")
                End If

                .AppendNewLine("[Geometry] --> Inlet nozzle factor ")
                .AppendNewLine("[Geometry] --> Outlet nozzle factor ")
                .AppendNewLine("[Geometry] --> Include U-bends area in total surface? ")
                .AppendNewLine("[Geometry] --> Minimum bend radius ")
                .AppendNewLine("[Geometry] --> Tube- pass rib")
                .AppendNewLine("[Geometry] --> Tube inner diameter")
                .AppendNewLine("[Geometry] --> Equivalent diameter")
                .AppendNewLine("[Geometry] --> External surface/unit length")
                .AppendNewLine("[Geometry] --> Tube- floating head")
                ' The distributor belts line is the only conditional entry in the Geometry group
                ' and appears only when vapblts equals "N".
                If vapblts = "N" Then
                    .AppendNewLine("[Geometry] --> NO distributor belts")
                End If
                ' All Mat_Bud entries are unconditional, so the whole materials and cost list is
                ' written for every file.
                .AppendNewLine("[Mat_Bud] --> Max tube stress")
                .AppendNewLine("[Mat_Bud] --> Tubesheet stress")
                .AppendNewLine("[Mat_Bud] --> Shell pipe stress")
                .AppendNewLine("[Mat_Bud] --> Atm. bolt stress")
                .AppendNewLine("[Mat_Bud] --> Opr. bolt stress")
                .AppendNewLine("[Mat_Bud] --> Gasket sel code?")
                .AppendNewLine("[Mat_Bud] --> Gasket¡°Y¡±")
                .AppendNewLine("[Mat_Bud] --> Gasket¡°M¡±")
                .AppendNewLine("[Mat_Bud] --> Gasket¡°B¡±")
                .AppendNewLine("[Mat_Bud] --> Currency")
                .AppendNewLine("[Mat_Bud] --> xE")
                .AppendNewLine("[Mat_Bud] --> Weight")
                .AppendNewLine("[Mat_Bud] --> Length")
                .AppendNewLine("[Mat_Bud] --> Tubing/C.Stl")
                .AppendNewLine("[Mat_Bud] --> Tubing/304SS")
                .AppendNewLine("[Mat_Bud] --> Tubing/Cu-Ni")
                .AppendNewLine("[Mat_Bud] --> Tubing/Ti")
                .AppendNewLine("[Mat_Bud] --> Tubing/Adm")
                .AppendNewLine("[Mat_Bud] --> Plate/C.Stl ")
                .AppendNewLine("[Mat_Bud] --> Plate/304SS")
                .AppendNewLine("[Mat_Bud] --> Plate/Cu-Ni")
                .AppendNewLine("[Mat_Bud] --> Plate/Ti")
                .AppendNewLine("[Mat_Bud] --> Plate/NRB")
                .AppendNewLine("[Mat_Bud] --> Forging/C.Stl ")
                .AppendNewLine("[Mat_Bud] --> Forging/304SS")
                .AppendNewLine("[Mat_Bud] --> Pipe/C.Stl ")
                .AppendNewLine("[Mat_Bud] --> Pipe/304SS")
                .AppendNewLine("[Mat_Bud] --> Tubing cost")
                .AppendNewLine("[Mat_Bud] --> Cost/Manhour/Machine")
                .AppendNewLine("[Mat_Bud] --> Cost/Manhour/Fabrication")
                .AppendNewLine("[Mat_Bud] --> Manhour mult./Machine")
                .AppendNewLine("[Mat_Bud] --> Manhour mult./ Fabrication")

                ' The Option 1 list under "other" is separate from the per-side Option 1 entries
                ' written earlier, and none of these lines is conditional.
                .AppendNewLine("[Option 1] --> Bypass exact count?")
                .AppendNewLine("[Option 1] --> Nuc.boiling coef ")
                .AppendNewLine("[Option 1] --> Max heat flux")
                .AppendNewLine("[Option 1] --> Shellside boiling?")
                .AppendNewLine("[Option 1] --> Tube boiling?")
                .AppendNewLine("[Option 1] --> Curve fit A ")
                .AppendNewLine("[Option 1] --> Curve fit B ")
                .AppendNewLine("[Option 1] --> Curve fit fluid")
                .AppendNewLine("[Option 1] --> K-vertica")
                .AppendNewLine("[Option 1] --> K-horizontal ")
                .AppendNewLine("[Option 1] --> Vary hot flow?")
                .AppendNewLine("[Option 1] --> Vary cold flow?")
                .AppendNewLine("[Option 1] --> Bypass exact count")
                .AppendNewLine("[Option 1] --> Liquid level")
                .AppendNewLine("[Option 1] --> Bypass drywall calc?")
                .AppendNewLine("[Option 1] --> Buddle flow fraction")

                ' The Option 2 entries are also unconditional, except for the two tape lines at
                ' the end.
                .AppendNewLine("[Option 2] --> Do calculations?")
                .AppendNewLine("[Option 2] --> Manx entrance span")
                .AppendNewLine("[Option 2] --> Max inlet span")
                .AppendNewLine("[Option 2] --> Max central  span")
                .AppendNewLine("[Option 2] --> Max outlet span")
                .AppendNewLine("[Option 2] --> Max exit span")
                .AppendNewLine("[Option 2] --> Stability constant ")
                .AppendNewLine("[Option 2] --> Log decrement")
                .AppendNewLine("[Option 2] --> Acoustic Dimension")
                .AppendNewLine("[Option 2] --> VTR case")

                .AppendNewLine("[Option 2] --> P or F Calc?")
                .AppendNewLine("[Option 2] --> LL above T.S")
                .AppendNewLine("[Option 2] --> Inlet valve %")
                .AppendNewLine("[Option 2] --> Equiv. length ")
                .AppendNewLine("[Option 2] --> Co-current  ?")
                .AppendNewLine("[Option 2] --> Twist ratio")
                .AppendNewLine("[Option 2] --> Zone Increments")
                .AppendNewLine("[Option 2] --> Zone #1")
                .AppendNewLine("[Option 2] --> Zone #2")
                .AppendNewLine("[Option 2] --> Zone #3")
                .AppendNewLine("[Option 2] --> Tubeside Correlations")
                .AppendNewLine("[Option 2] --> Two Phase")
                .AppendNewLine("[Option 2] --> Laminar Flow")
                .AppendNewLine("[Option 2] --> Shellside")
                .AppendNewLine("[Option 2] --> Natural conv. Tubes?")
                ' Both tape lines are written together, and only when Tape equals "N"; for any
                ' other value neither appears.
                If Tape = "N" Then
                    .AppendNewLine("[Option 2] --> Tape Thickness")
                    .AppendNewLine("[Option 2] --> Twist Ratio")
                End If

            End With

            ' LogCheckZeroInformation runs only after the whole list above has been appended, and
            ' only if no append has thrown. Because the call is inside the Try, an exception from
            ' it also makes the method return False.
            LogCheckZeroInformation()

        Catch ex As Exception
            ' The exception is discarded, so the caller sees only False. Lines appended before the
            ' failure stay in m_objLogger, and the log may end partway through the list.
            logstatus = False
        End Try
        ' logstatus is the single exit value: True unless the Catch ran.
        Return logstatus
    End Function

End Class
