' Writes a plain-text report to m_objLogger naming every checked class member whose value is zero,
' as the header says these are not carried into HTFS+. The report is a fixed banner followed by
' three titled sections (hot side, air side, other data), and each section is a run of independent
' zero tests that each append one tagged line. The method reads the members and never changes
' them, and its only state besides the logger output is the Boolean result. It returns True when
' every logging call completes and False when any of them throws.
Option Strict Off
Option Explicit On

Imports System.Double
Imports ATVDataServer

Partial Public Class CAcxFileConvertor

    'Hot side

    Private Function LogCheckZeroInformation() As Boolean

        ' The result starts as True and only the Catch sets it to False, so the zero checks
        ' themselves never affect the return value; only a failure while logging does.
        Dim bReturn As Boolean = True
        Try
            ' Every .AppendNewLine inside this block goes to m_objLogger, one line per call, so
            ' the report lists items in exactly the order of the statements below.
            With m_objLogger
                ' The banner and the section titles further down are written unconditionally, so
                ' even when no value is zero the report still contains the header and three empty
                ' sections.
                Call .AppendNewLine("==================================================================== ")
                Call .AppendNewLine("Following items in ACX have 0 value and are not transfered to HTFS+")
                Call .AppendNewLine(" ")

                Call .AppendNewLine("  ")
                Call .AppendNewLine("=== HOT SIDE DATA ===")
                Call .AppendNewLine("  ")
                ' Each test stands alone: a zero member appends one line of the form "[ Section ]
                ' --> label", and a nonzero member writes nothing. For example, with WT = 0 and
                ' PP1 = 5 only the "Mass flow rate" line appears.
                If WT = 0 Then Call .AppendNewLine("[ Process ] --> Mass flow rate")
                If PP1 = 0 Then Call .AppendNewLine("[ Process ] --> Pressure In")
                If PD = 0 Then Call .AppendNewLine("[ Process ] --> Pressure Drop")
                If CC1 = 0 Then Call .AppendNewLine("[ Process ] --> Specific heat")
                If UU1 = 0 Then Call .AppendNewLine("[ Process ] --> Viscosity")
                If KK1 = 0 Then Call .AppendNewLine("[ Process ] --> Thermal conductivity")
                If RR1 = 0 Then Call .AppendNewLine("[ Process ] --> Density")
                ' These tests reuse the labels from the checks above (CC1/CC2, UU1/UU2, KK1/KK2,
                ' RR1/RR2), so the log text alone does not show which of the like-named members
                ' was zero.
                If CC2 = 0 Then Call .AppendNewLine("[ Process ] --> Specific heat")
                If UU2 = 0 Then Call .AppendNewLine("[ Process ] --> Viscosity")
                If KK2 = 0 Then Call .AppendNewLine("[ Process ] --> Thermal conductivity")
                If RR2 = 0 Then Call .AppendNewLine("[ Process ] --> Density")
                If UU3 = 0 Then Call .AppendNewLine("[ Process ] --> visc point")
                If CC4 = 0 Then Call .AppendNewLine("[ Process ] --> Specific heat")
                If UU4 = 0 Then Call .AppendNewLine("[ Process ] --> Viscosity")
                If KK4 = 0 Then Call .AppendNewLine("[ Process ] --> Thermal conductivity")
                If MW4 = 0 Then Call .AppendNewLine("[ Process ] --> Molecular weight")
                If CC5 = 0 Then Call .AppendNewLine("[ Process ] --> Specific heat")
                If UU5 = 0 Then Call .AppendNewLine("[ Process ] --> Viscosity")
                If KK5 = 0 Then Call .AppendNewLine("[ Process ] --> Thermal conductivity")
                If MW5 = 0 Then Call .AppendNewLine("[ Process ] --> Molecular weight")
                If PCRIT = 0 Then Call .AppendNewLine("[ Process ] --> Critical Pressure")

                Call .AppendNewLine("  ")
                Call .AppendNewLine("=== AIR SIDE DATA ===")
                Call .AppendNewLine("  ")
                ' i_dto, i_pt, i_fh, i_ft and i_nf are tested again in the OTHER DATA section, so
                ' a zero in any of them appears once under "[ AirSide ]" and again under "[
                ' Exchanger ]".
                If i_dto = 0 Then Call .AppendNewLine("[ AirSide ] --> Tube o.d.")
                If i_pt = 0 Then Call .AppendNewLine("[ AirSide ] --> Tube pitch")
                If i_fh = 0 Then Call .AppendNewLine("[ AirSide ] --> Fin height")
                If i_ft = 0 Then Call .AppendNewLine("[ AirSide ] --> Fin thickness")
                ' i_fintyp is a String, so it is compared with the text "0".
                If i_fintyp = "0" Then Call .AppendNewLine("[ AirSide ] --> Fin type")
                If i_nf = 0 Then Call .AppendNewLine("[ AirSide ] --> Fin density")
                If i_finsrf = 0 Then Call .AppendNewLine("[ AirSide ] --> Fin surface")

                ' Properties at reference points #1 and #2 are tested separately, and the point
                ' number in each label shows which set the zero came from.
                If dSpHtVapOT_1 = 0 Then Call .AppendNewLine("[ AirSide ] --> Specific heat(Ref.Point #1)")
                If dViscVapOT_1 = 0 Then Call .AppendNewLine("[ AirSide ] --> Viscosity(Ref.Point #1)")
                If dThCoVapOT_1 = 0 Then Call .AppendNewLine("[ AirSide ] --> Thermal cond.(Ref.Point #1)")
                If dSpHtVapOT_2 = 0 Then Call .AppendNewLine("[ AirSide ] --> Specific heat(Ref.Point #2)")
                If dViscVapOT_2 = 0 Then Call .AppendNewLine("[ AirSide ] --> Viscosity(Ref.Point #2)")
                If dThCoVapOT_2 = 0 Then Call .AppendNewLine("[ AirSide ] --> Thermal cond.(Ref.Point #2)")
                If dMolWtVapOT = 0 Then Call .AppendNewLine("[ AirSide ] --> Molecular weight")

                Call .AppendNewLine("  ")
                Call .AppendNewLine("=== OTHER DATA ===")
                Call .AppendNewLine("  ")

                ' Lines in this section carry the "[ Exchanger ]" tag, and from the longitudinal
                ' tube pitch onward the "[ Options ]" tag, all under the single OTHER DATA title.
                If i_bunmx = 0 Then Call .AppendNewLine("[ Exchanger ] --> Max bundle width")
                If i_baymx = 0 Then Call .AppendNewLine("[ Exchanger ] --> Max bay width")
                If i_nr = 0 Then Call .AppendNewLine("[ Exchanger ] --> No. tube rows")
                ' i_zpass is a String, so it is compared with the text "0" like the fin type.
                If i_zpass = "0" Then Call .AppendNewLine("[ Exchanger ] --> Pass arrangement")
                If i_nin = 0 Then Call .AppendNewLine("[ Exchanger ] --> Inlet noz/header")
                If i_non = 0 Then Call .AppendNewLine("[ Exchanger ] --> Outlet noz/header")
                If i_dto = 0 Then Call .AppendNewLine("[ Exchanger ] --> Tube o.d.")
                If i_xt = 0 Then Call .AppendNewLine("[ Exchanger ] --> Tube thickness")
                If i_xt = 0 Then Call .AppendNewLine("[ Exchanger ] --> Tube thickness")
                If i_L = 0 Then Call .AppendNewLine("[ Exchanger ] --> Tube length")
                If i_pt = 0 Then Call .AppendNewLine("[ Exchanger ] --> Tube pitch")
                If i_tubek = 0 Then Call .AppendNewLine("[ Exchanger ] --> Thermal cond.")
                If i_pt = 0 Then Call .AppendNewLine("[ Exchanger ] --> Tube pitch")
                If i_fh = 0 Then Call .AppendNewLine("[ Exchanger ] --> Fin height")
                If i_ft = 0 Then Call .AppendNewLine("[ Exchanger ] --> Fin thickness")
                If i_nf = 0 Then Call .AppendNewLine("[ Exchanger ] --> Fins density")
                If i_fink = 0 Then Call .AppendNewLine("[ Exchanger ] --> Thermal cond.")

                If i_vfs = 0 Then Call .AppendNewLine("[ Exchanger ] --> Face velocity")
                If dFlRaAirSide = 0 Then Call .AppendNewLine("[ Exchanger ] --> Air mass flow")
                If dInletGaugePres = 0 Then Call .AppendNewLine("[ Exchanger ] --> Inlet pressure")
                If i_fpb = 0 Then Call .AppendNewLine("[ Exchanger ] --> Fans per bay")
                If i_fdiamx = 0 Then Call .AppendNewLine("[ Exchanger ] --> Max fan diameter")
                If i_dpwrmx = 0 Then Call .AppendNewLine("[ Exchanger ] --> Max driver power")
                If i_faneff = 0 Then Call .AppendNewLine("[ Exchanger ] --> Fan efficiency(%)")
                If i_drveff = 0 Then Call .AppendNewLine("[ Exchanger ] --> Drive efficiency(%)")
                If i_ntt = 0 Then Call .AppendNewLine("[ Exchanger ] --> Tubes per bundle")
                If i_ntp = 0 Then Call .AppendNewLine("[ Exchanger ] --> Tube passes/bundle")
                If i_bnpby = 0 Then Call .AppendNewLine("[ Exchanger ] --> Bundles per bay")
                If i_baypar = 0 Then Call .AppendNewLine("[ Exchanger ] --> Bays in parallel")
                If i_diain = 0 Then Call .AppendNewLine("[ Exchanger ] --> Inlet noz/header diameter")
                If i_diaout = 0 Then Call .AppendNewLine("[ Exchanger ] --> Outlet noz/header diameter")

                ' These option values appear under OTHER DATA with their own tag rather than under
                ' a separate section title.
                If dTubePitRD = 0 Then Call .AppendNewLine("[ Options ] --> Longitudinal tube pitch")
                If i_ytwist = 0 Then Call .AppendNewLine("[ Options ] --> Twist ratio")
                If i_del = 0 Then Call .AppendNewLine("[ Options ] --> Tape thickness")
            End With

        Catch ex As Exception
            ' If a logging call throws partway through, the lines already written stay in the log
            ' and the remaining checks are skipped. The caller gets False instead of the
            ' exception.
            bReturn = False
        End Try
        ' Assigning to the function name sets the value that End Function returns: True after a
        ' full run and False after a caught exception.
        LogCheckZeroInformation = bReturn
    End Function
End Class
