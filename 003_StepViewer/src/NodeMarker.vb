Imports SlimDX
Imports DX11Engine

''' <summary>
''' Marks the shown nodes (KnotenAnzeigen) in node mode with a small cross of three lines along
''' x, y and z, as a LineList. The half length of each line is 0.005 * knoten_skalierung in view
''' units, where the whole model spans about 1; the picked node is red, the others dark blue. If
''' construction fails, the buffers stay empty and the cause is kept in LastError.
''' </summary>
Public Class NodeMarker
    Inherits LineListData

    ' The picked node and the shown nodes, for WriteVertices.
    Private _Ausgewaehlt As Integer
    Private _Zeigen() As Boolean

#Region " Construtors "

    ''' <param name="ausgewaehlt">The picked node, drawn red; 0 for none.</param>
    Public Sub New(ByVal dX11Device As DX11Engine.DX11Device, ByVal ausgewaehlt As Integer)
        _Ausgewaehlt = ausgewaehlt
        CreateBuffers(dX11Device)
    End Sub

#End Region

#Region " Shown nodes "

    ''' <summary>
    ''' The nodes node mode shows and picks: with outside_modus 1 the nodes of the outside edges
    ''' in7ka, otherwise the nodes of every face that is drawn (le not 0, group not -1).
    ''' </summary>
    Public Shared Function KnotenAnzeigen() As Boolean()
        Dim zeigen(neck) As Boolean
        Dim i, k, knoten As Integer
        If outside_modus = 1 And nelka > 0 Then
            For i = 1 To nelka
                For k = 1 To 2
                    knoten = Math.Abs(in7ka(i, k))
                    If knoten > 0 And knoten <= neck Then zeigen(knoten) = True
                Next
            Next
        Else
            For i = 1 To nfla
                If le(i) = 0 Then Continue For
                If in5(le(i), 4) = -1 Then Continue For
                For k = 1 To 3
                    knoten = Math.Abs(kfl(i, k))
                    If knoten > 0 And knoten <= neck Then zeigen(knoten) = True
                Next
            Next
        End If
        Return zeigen
    End Function

#End Region

#Region " Lines "

    ''' <summary>
    ''' Three lines per shown node.
    ''' </summary>
    Protected Overrides Function LineCount() As Integer
        Dim i, anzahl As Integer
        _Zeigen = KnotenAnzeigen()
        anzahl = 0
        For i = 1 To neck
            If _Zeigen(i) Then anzahl = anzahl + 1
        Next
        Return anzahl * 3
    End Function

    Protected Overrides Sub WriteVertices(ByVal vertexDatastream As DataStream)
        Dim vertex As CustomVertex.PositionColored
        Dim mitte As Vector3
        Dim i, k As Integer
        Dim groesse As Single = 0.005F * knoten_skalierung
        Dim achse() As Vector3 = {New Vector3(groesse, 0, 0), New Vector3(0, groesse, 0), New Vector3(0, 0, groesse)}
        For i = 1 To neck
            If Not _Zeigen(i) Then Continue For
            mitte = sichtkoordinaten(i)
            If i = _Ausgewaehlt Then
                vertex.Color = New Vector3(1, 0, 0)
            Else
                vertex.Color = New Vector3(0, 0, 0.5)
            End If
            For k = 0 To 2
                vertex.Position = mitte - achse(k)
                vertexDatastream.Write(vertex)
                vertex.Position = mitte + achse(k)
                vertexDatastream.Write(vertex)
            Next
        Next
    End Sub

#End Region

End Class
