Imports SlimDX

''' <summary>
''' Draws the outside edges in7ka(1..nelka), as "Show Outside-Nodes" (knotenmodus,
''' hidden_line.fla_search2c_2d) finds them, as a blue LineList while outside_modus is 1. It is
''' Kanten1Data in another colour.
''' </summary>
Public Class Kanten1bData
    Inherits Kanten1Data

    Public Sub New(ByVal dX11Device As DX11Engine.DX11Device)
        MyBase.New(dX11Device, New Vector3(0, 0, 1))
    End Sub

End Class
