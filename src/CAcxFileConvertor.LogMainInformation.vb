' Writes the fixed opening section of a conversion log: a header naming the source and target
' files, then fixed lists of input items that have no counterpart in the target format, grouped as
' hot side, air side and other data. All output goes through the shared m_objLogger field, so that
' logger must exist before this runs, and lines appear in the order they are appended. Two class
' fields, des and i_tape, switch a few optional lines on. After the lists, LogCheckZeroInformation
' is called, and the Boolean result reports whether any step raised an error.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ATVService
Imports System.IO
Imports ATVInterfacesVB
Imports System.Text.RegularExpressions

Partial Public Class CAcxFileConvertor

    ''' <summary>
    ''' Returns True when every line is written and LogCheckZeroInformation returns without error,
    ''' and False otherwise. Both names are only read and concatenated into the header, and nothing
    ''' here assigns to them despite ByRef. An empty name still produces a header line, with nothing
    ''' after the label.
    ''' </summary>
    Private Function LogMainInformation(ByRef AciFileName As String, ByRef EdrFileName As String) As Boolean

        ' From here on, any runtime error jumps to the label at the end instead of reaching the
        ' caller. That includes an error raised inside LogCheckZeroInformation and not handled
        ' there.
        On Error GoTo LogMainInformation_Error

        ' Set first so that the normal exit path returns True; only the error label changes it.
        LogMainInformation = True

        ' Each AppendNewLine call below adds one line in order. The blank and single-space strings
        ' act as spacer lines between sections.
        With m_objLogger
            'Adding the text header about conversion.
            .AppendNewLine("BelneLia,File Converter For HTFS+ ,Date: " & Now)
            ' Now is turned into text by string concatenation, so the date format follows the
            ' current culture.
            .AppendNewLine("From : " & AciFileName)
            .AppendNewLine("To: " & EdrFileName & ", HTFS+ Version: " & ATVService_Version_Number)

            .AppendNewLine(" ")
            .AppendNewLine("Following items in ACX  have no match in HTFS+  ")
            .AppendNewLine("  ")

            ' Hot-side section: the process and duty entries are fixed and are written on every
            ' call, whatever the input file held.
            .AppendNewLine("=== HOT SIDE UNMACTHED DATA ===")
            .AppendNewLine("  ")

            .AppendNewLine("[Process] --> Duty:(Vapor)")
            .AppendNewLine("[Process] --> Duty:(Two phase)")
            .AppendNewLine("[Process] --> Duty:(Liquid)")
            .AppendNewLine("[Process] --> Duty:(Total)")
            .AppendNewLine("[Process] --> Dew point")
            .AppendNewLine("[Process] --> bubble point")
            .AppendNewLine("[Process] --> Critical Pressure")
            .AppendNewLine("[Process] --> Comp.")


            .AppendNewLine("[Process] --> Latent heat")
            .AppendNewLine("[Duty] --> Duty 1")
            .AppendNewLine("[Duty] --> Duty 2")
            .AppendNewLine("[Duty] --> Duty 3")
            .AppendNewLine("[Duty] --> Duty 4")
            .AppendNewLine("[Duty] --> Duty 5")
            .AppendNewLine("[Duty] --> Tempeature 1")
            .AppendNewLine("[Duty] --> Tempeature 2")
            .AppendNewLine("[Duty] --> Tempeature 3")
            .AppendNewLine("[Duty] --> Tempeature 4")
            .AppendNewLine("[Duty] --> Tempeature 5")
            .AppendNewLine("[Duty] --> Vapor 1")
            .AppendNewLine("[Duty] --> Vapor 2")
            .AppendNewLine("[Duty] --> Vapor 3")
            .AppendNewLine("[Duty] --> Vapor 4")
            .AppendNewLine("[Duty] --> Vapor 5")
            .AppendNewLine("  ")

            ' Air-side section, also written on every call.
            .AppendNewLine("=== AIR SIDE UNMACTHED DATA ===")
            .AppendNewLine("  ")

            .AppendNewLine("[AirSide] --> Filename")
            .AppendNewLine("[AirSide] --> Description")
            .AppendNewLine("[AirSide] --> Fin surface")
            .AppendNewLine("[AirSide] --> Filename")

            .AppendNewLine("[AirSide] --> Face vilocity(STP)(Point 1)")
            .AppendNewLine("[AirSide] --> Film coeff.(Fin)(Point 1)")
            .AppendNewLine("[AirSide] --> Static Press(1 Row)(Point 1)")
            .AppendNewLine("[AirSide] --> Face vilocity(STP)(Point 2)")
            .AppendNewLine("[AirSide] --> Film coeff.(Fin)(Point 2)")
            .AppendNewLine("[AirSide] --> Static Press(1 Row)(Point 2)")
            .AppendNewLine("[AirSide] --> Use curve fit data")

            .AppendNewLine("  ")
            ' This section mixes exchanger, option and material entries. Only the two If blocks
            ' below make its length vary.
            .AppendNewLine("=== OTHER UNMATCHED DATA ===")
            .AppendNewLine("  ")

            .AppendNewLine("[Exchanger] --> Case Description")
            .AppendNewLine("[Exchanger] --> Max U (bare tube)")
            .AppendNewLine("[Exchanger] --> Min tube passes")
            .AppendNewLine("[Exchanger] --> Vary tube passes?")
            .AppendNewLine("[Exchanger] --> Pass increment")
            .AppendNewLine("[Exchanger] --> Max tube passes")
            .AppendNewLine("[Exchanger] --> Face vilocity")
            .AppendNewLine("[Exchanger] --> Fan-hub dia. Ratio")

            ' The fan diameter line is added only when the des field is exactly the one-letter
            ' string D. Any other value, including an empty string, skips it.
            If (des = "D") Then
                .AppendNewLine("[Exchanger] --> Max fan diameter")
            End If

            .AppendNewLine("[Options] --> Film coefficient multiplier")
            .AppendNewLine("[Options] --> Static pressure multiplier")
            .AppendNewLine("[Options] --> Spec film coeff(Fin)")
            .AppendNewLine("[Options] --> Fin bond resistance")
            .AppendNewLine("[Options] --> Percent face area blocked")
            .AppendNewLine("[Options] --> Plenum height(I.D. fans)")
            .AppendNewLine("[Options] --> Vary rows per pass?")
            .AppendNewLine("[Options] --> Rows in first pass")
            .AppendNewLine("[Options] --> Rows in second pass")
            .AppendNewLine("[Options] --> Film coefficient multiplier")
            .AppendNewLine("[Options] --> Pressure drop multiplier")


            .AppendNewLine("[Options] --> Max film coeff.(i.d.)")
            .AppendNewLine("[Options] --> Cond/Boil film coeff.(i.d.)")
            .AppendNewLine("[Options] --> Percent tube plugged")
            .AppendNewLine("[Options] --> Bypass tube wall dryout")

            .AppendNewLine("[Options] --> %Maldistribution")

            .AppendNewLine("[Options] --> Two-phase correlation")

            'If twist=N, put out tape thickness 

            If (i_tape = "N") Then
                ' Twist ratio and tape thickness are written together and only when i_tape equals
                ' N, so they either both appear or are both absent.
                .AppendNewLine("[Options] --> Twist ratio")
                .AppendNewLine("[Options] --> Tape thicknessS")
            End If
            ' Material block: four entries per material, then cost, weight, unit and fabrication
            ' items, all written on every call.
            .AppendNewLine("[Material] --> Tubes(CS)")
            .AppendNewLine("[Material] --> Header(CS)")
            .AppendNewLine("[Material] --> Fins(CS)")
            .AppendNewLine("[Material] --> Structural(CS)")

            .AppendNewLine("[Material] --> Tubes(SS)")
            .AppendNewLine("[Material] --> Header(SS)")
            .AppendNewLine("[Material] --> Fins(SS)")
            .AppendNewLine("[Material] --> Structural(SS)")

            .AppendNewLine("[Material] --> Tubes(Cu-Ni)")
            .AppendNewLine("[Material] --> Header(Cu-Ni)")
            .AppendNewLine("[Material] --> Fins(Cu-Ni)")
            .AppendNewLine("[Material] --> Structural(Cu-Ni)")

            .AppendNewLine("[Material] --> Tubes(Ti)")
            .AppendNewLine("[Material] --> Header(Ti)")
            .AppendNewLine("[Material] --> Fins(Ti)")
            .AppendNewLine("[Material] --> Structural(Ti)")


            .AppendNewLine("[Material] --> Tubes(Adm)")
            .AppendNewLine("[Material] --> Header(Adm)")
            .AppendNewLine("[Material] --> Fins(Adm)")
            .AppendNewLine("[Material] --> Structural(Adm)")

            .AppendNewLine("[Material] --> Tubes(Ni)")
            .AppendNewLine("[Material] --> Header(Ni)")
            .AppendNewLine("[Material] --> Fins(Ni)")
            .AppendNewLine("[Material] --> Structural(Ni)")


            .AppendNewLine("[Material] --> Tubes(Cu)")
            .AppendNewLine("[Material] --> Header(Cu)")
            .AppendNewLine("[Material] --> Fins(Cu)")
            .AppendNewLine("[Material] --> Structural(Cu)")


            .AppendNewLine("[Material] --> Tubes(Al)")
            .AppendNewLine("[Material] --> Header(Al)")
            .AppendNewLine("[Material] --> Fins(Al)")
            .AppendNewLine("[Material] --> Structural(Al)")


            .AppendNewLine("[Material] --> Bare(Cost)")
            .AppendNewLine("[Material] --> Finned(Cost)")
            .AppendNewLine("[Material] --> Bare(Weight)")
            .AppendNewLine("[Material] --> Finned(Weight)")
            .AppendNewLine("[Material] --> Fan")
            .AppendNewLine("[Material] --> Motor")
            .AppendNewLine("[Material] --> Driver")
            .AppendNewLine("[Material] --> Electric")
            .AppendNewLine("[Material] --> Louvres")
            .AppendNewLine("[Material] --> Hail screens")
            .AppendNewLine("[Material] --> Bug sreens")
            .AppendNewLine("[Material] --> Steam coils")
            .AppendNewLine("[Material] --> Currency")
            .AppendNewLine("[Material] --> Weight")
            .AppendNewLine("[Material] --> Length")
            .AppendNewLine("[Material] --> Labor cost")
            .AppendNewLine("[Material] --> Shop eff")
            .AppendNewLine("[Material] --> Paint cost")
            .AppendNewLine("[Material] --> Header stress")


        End With
        ' Runs after the fixed lists, so anything it writes through the shared logger follows
        ' them. An unhandled error inside it still lands in this function's handler and turns the
        ' result False.
        LogCheckZeroInformation()

        ' Turns the handler off before the normal exit.
        On Error GoTo 0
        Exit Function

LogMainInformation_Error:

        ' Lines appended before the error stay in the log, because the handler does not remove
        ' them. The caller only sees False and must decide what to do with that partial output.
        LogMainInformation = False

    End Function

End Class
