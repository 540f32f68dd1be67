''' <summary>
''' The viewer's global values. All arrays count from 1; the code that fills them sizes them with
''' ReDim, up to the *zulaessig limits below.
''' </summary>
Module Module1

    ' ---------------------------------------------------------------------------------------
    ' Model
    ' ---------------------------------------------------------------------------------------
    ''' <summary>Node coordinates (node, 1..3 = x, y, z), stored minus xe_z, ye_z, ze_z.</summary>
    Public din8(,) As Single
    ''' <summary>Copy of din8 kept by original_koordinaten_sichern.</summary>
    Public din8_sicher(,) As Single
    ''' <summary>Copy of le kept by the model cut, for original_model_return.</summary>
    Public le_sicher() As Integer
    ''' <summary>Element nodes (element, 1..10); column 4 is the face or edge id.</summary>
    Public in7(,) As Integer
    ''' <summary>Group of each element or face; 0 hides it.</summary>
    Public le() As Integer
    ''' <summary>Group table (group, 1..10): 1 dof, 2 nodes per element, 3 type, 4 shown (-1 hidden),
    ''' 5 material, 6 colour, 7..9 red, green, blue.</summary>
    Public in5(,) As Integer
    ''' <summary>Part table kept while edge mode is on.</summary>
    Public in55(,) As Integer
    ''' <summary>Triangles (face, 1..11): 1..3 nodes, 4 remaining node, 5 surface, 10 element.</summary>
    Public kfl(,) As Integer
    ''' <summary>Edge lines (edge, 1..3): node a, node b, face.</summary>
    Public in7ka(,) As Integer
    ''' <summary>Selected edge group of each face (1), or kept in the reduced model (-1).</summary>
    Public le_ngr() As Integer
    ''' <summary>Elements picked by the zoom box or by clicking triangles.</summary>
    Public ibe() As Integer

    Public neck As Integer
    Public nel As Integer
    Public nfla As Integer
    Public ngrup As Integer
    Public nelka As Integer
    Public nface As Integer
    Public nber As Integer
    Public ngr As Integer
    Public ngr_neu As Integer
    Public ngrup1 As Integer
    Public neck_sim As Integer
    Public nel_sim As Integer
    Public neck_mess As Integer
    Public neck_mess_alt As Integer

    ' Limits of the model arrays, shown in the model info.
    Public din8zulaessig As Integer = 500000
    Public in7zulaessig As Integer = 1000000
    Public in7ka_zulaessig As Integer = 1500000
    Public nmi_zul As Integer
    Public nmin_zul As Integer
    Public means_version As Integer

    ' Offset of the stored coordinates, view centre and view scale.
    Public xe_z As Single
    Public ye_z As Single
    Public ze_z As Single
    Public xe_za As Single
    Public ye_za As Single
    Public ze_za As Single
    Public xmaxver As Single

    ''' <summary>
    ''' Node n in the coordinates the geometry is drawn in: (din8 - view centre) / xmaxver.
    ''' </summary>
    Public Function sichtkoordinaten(ByVal n As Integer) As SlimDX.Vector3
        Return New SlimDX.Vector3((din8(n, 1) - xe_za) / xmaxver, (din8(n, 2) - ye_za) / xmaxver, (din8(n, 3) - ze_za) / xmaxver)
    End Function

    ' ---------------------------------------------------------------------------------------
    ' Files and folders
    ' ---------------------------------------------------------------------------------------
    Public datei_name As String
    Public datei_name_file As String
    Public meansdatei As String
    Public meansfile As String
    Public meansstruktur As String
    Public meansstl As String
    Public meansdxf As String
    Public meansstep As String
    Public means3ds As String
    Public meansobj As String
    Public meansprinter As String
    Public meansanimation As String
    Public netzwerk_path As String
    Public sAppPath1 As String
    Public sAppPath1_haupt As String
    ''' <summary>Recent files (1..meintrag).</summary>
    Public meineintrag() As String
    Public meintrag As Integer

    Public cadfilter As Integer
    Public datei_hinzufügen As Integer
    Public step2stl_umwandeln As Integer
    Public einlesen_abbrechen As Integer
    Public autocad_version As Integer
    Public markup_anzahl As Integer
    Public markup_erstellen As Integer
    ''' <summary>Text markups (line 1..8, markup), as the $MARKUP block holds them: 1 text, 2 x, 3 y (panel pixels), 4 colour name (black, blue, green, cyan, red, magenta, yellow, white), 5..8 unused.</summary>
    Public markup_felder(,) As String
    Public messpunkte_erzeugen As Integer
    Public koordinaten_sichern As Integer
    Public msimplification As Integer
    Public wert_simplify As Single

    ' ---------------------------------------------------------------------------------------
    ' Modes and picking
    ' ---------------------------------------------------------------------------------------
    Public knoten_modus As Integer
    Public flaechen_modus As Integer
    Public eg_modus As Integer
    Public eg_ngr As Integer
    Public edge_modus_an As Integer
    Public kantenmodell_modus As Integer
    Public outside_modus As Integer
    Public reduce_modell As Integer
    Public aktion As Integer
    Public rechteck_aufziehen As Integer
    Public pan_wieder_einschalten As Integer
    Public iface2 As Integer
    Public iface_alt As Integer
    ''' <summary>Picked points (1..2) of a measurement.</summary>
    Public messpunkte() As Integer
    Public messpunkte_erstellen As Integer
    Public bemassung_an As Integer
    Public knoten_numerierung_einschalten As Integer
    Public knoten_skalierung As Single
    Public textbox_eingabe_geoeffnet As Integer
    Public language As Integer
    Public wert As Integer
    Public wert_2 As Integer
    Public wert_m8 As Integer

    ' Mouse corner and zoom box in panel pixels.
    Public startx As Integer
    Public starty As Integer
    Public xmin_reck As Integer
    Public xmax_reck As Integer
    Public ymin_reck As Integer
    Public ymax_reck As Integer

    ' ---------------------------------------------------------------------------------------
    ' View and colours
    ' ---------------------------------------------------------------------------------------
    ''' <summary>Saved view values (1..28).</summary>
    Public gedrehte_ansicht() As Single
    ''' <summary>Only data1(1, 1) is used: the chosen view preset.</summary>
    Public data1(,) As Integer
    Public beleuchtungs_staerke As Integer
    Public i1_modell As Integer
    Public i2_modell As Integer
    Public i3_modell As Integer
    Public i1_hintergrund As Integer
    Public i2_hintergrund As Integer
    Public i3_hintergrund As Integer

    ' ---------------------------------------------------------------------------------------
    ' Animation
    ' ---------------------------------------------------------------------------------------
    ''' <summary>Animation settings (field 1..15, animation).</summary>
    Public animations_felder(,) As String
    ''' <summary>Moved nodes or elements (node, animation); > 0 moves.</summary>
    Public ibe_ani(,) As Integer
    ''' <summary>Pivot points (point, 1..3 = x, y, z, animation).</summary>
    Public drehpunkte(,,) As Single
    Public anzahl_drehpunkte2() As Integer
    Public zzz_drehen() As Single
    Public anzahl_animationen As Integer
    Public anzahl_drehpunkte As Integer
    Public animation_erststart As Integer
    Public timer5_laufzeit As Integer
    Public schrittweite_von_translation As Single
    Public schrittweite_x_translation As Single
    Public schrittweite_y_translation As Single
    Public schrittweite_z_translation As Single
    Public xzent As Single
    Public yzent As Single
    Public zzent As Single
    Public xzent_weg As Single
    Public yzent_weg As Single
    Public zzent_weg As Single

    ' ---------------------------------------------------------------------------------------
    ' Licence dialog (Form2) and its bookkeeping in sichern_
    ' ---------------------------------------------------------------------------------------
    ''' <summary>The registration number as text, so that Len and Mid see its digits.</summary>
    Public registration_code As String
    Public activation As Double
    Public activation_code As Integer
    Public idemo As Integer
    Public idemo_ende As Integer
    Public idemo_weiter As Integer
    Public itage_vorgabe As Integer
    Public itage_wird_genommen As Integer
    Public i150_mku_testversion As Integer
    Public mku_testversion As Long
    Public mdatediff_datei As Long
    Public mdatediff_reg As Long
    Public itim As Integer
    Public kb_s As Integer
    Public kbl As Integer
    Public kbl2 As Integer
    Public kbl3 As Integer
    Public mu2 As Double
    Public mu3 As Double
    Public mu4 As Integer
    Public qb1 As String
    Public qb2 As String
    Public qb3 As String
    Public qbdate As String
    Public mk1 As String
    Public mk2 As String
    Public mk3 As String
    Public mdate As String

End Module
