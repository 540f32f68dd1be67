''' <summary>
''' The globals that the converter's files share (Form4, Form5, Form3, sichern). The viewer has its
''' own Module1, so this one is Module2.
''' </summary>
Module Module2

    ' The paths: STEP input, converted output, and the program that opens the output.
    Public cad_file_input As String
    Public cad_file_output As String
    Public pfadname_viewer As String
    ' Chosen in Setting: "0.9", "0.5", "0.1" or "0.01"; handed to step 1 (kmus.exe). It starts
    ' at "coarse", as Setting shows it checked.
    Public step_presicion As String = "0.9"

    ' Licence strings (qkl, qb12).
    Public qb1, qb2, qb3, qbdate As String
    Public mk1, mk2, mk3, mdate As String
    ' Len and Mid walk its digits, so it is a String.
    Public registration_code As String

    Public activation, mu2, mu3, mu4 As Double

    Public idemo, idemo_ende, idemo_weiter, i150_mku_testversion, itage_vorgabe As Integer
    Public kbl, kbl2, kbl3, kb_s, itage_wird_genommen As Integer
    Public activation_code, itim, wert, wert_s As Integer
    ' wert5 = 1: the paths came from the command line; wert55 = 1: started by a caller (the viewer).
    Public wert5, wert55 As Integer
    ' infobox: 1 runtime-info window, 2 only file.txt to the output. converter_filter: 1 MUP, 2 OBJ,
    ' 3 STL (ASCII), 5 DXF.
    Public infobox, converter_filter As Integer

    Public mdatediff_datei, mdatediff_reg, mku_testversion As Long

    ' Colours closer than this (per channel, as a part of 255) share one DXF layer; it starts at
    ' "moderate", as Setting shows it checked.
    Public toleranz_farben_dxf As Single = 0.1

End Module
