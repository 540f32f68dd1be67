''' <summary>
''' Names views. Front, Rear, Left and Right alias South, North, West and East, so these pairs share
''' the values 2 to 5.
''' </summary>
Public Module ViewPresetType
    Public Enum ViewPreset
        ' Orthogonal views
        Top = 0
        Bottom
        South
        Front = South
        North
        Rear = North
        West
        Left = West
        East
        Right = East

        ' Isometric top views
        IsoTopSW
        IsoTopSE
        IsoTopNE
        IsoTopNW
        ' Isometric bottom views
        IsoBottomSW
        IsoBottomSE
        IsoBottomNE
        IsoBottomNW
    End Enum
End Module
