''' <summary>
''' One filled polygon on the map: its vertex array is sized, then filled point by point, and drawn
''' with a caller-supplied matrix.
''' </summary>
Public Class MapBuilding
    Inherits MapObject

#Region "member"
    Private m_points As Point()
    Private m_num As Integer
    Private m_brush As SolidBrush = New SolidBrush(Color.Red)
#End Region

#Region "actions"
    ''' <summary>
    ''' Must precede AddPoint; ReDim to numPts-1 gives exactly numPts points, indexed 0 to numPts-1.
    ''' </summary>
    Public Sub SetNumPoints(ByVal numPts As Integer)
        m_num = numPts
        ReDim m_points(numPts - 1)
    End Sub
    Public Sub AddPoint(ByVal at As Integer, ByVal x As Integer, ByVal y As Integer)
        m_points(at).X = x
        m_points(at).Y = y
    End Sub
    Public Sub SetColor(ByVal color As Color)
        m_brush.Color = color
    End Sub
    Private container As System.Drawing.Drawing2D.GraphicsContainer
#End Region

#Region "overrides"
    Public Overrides Sub OnDraw(ByRef g As System.Drawing.Graphics, ByVal mtx As System.Drawing.Drawing2D.Matrix)
        ' The container saves the caller's graphics state, so setting the transform here is undone
        ' by EndContainer.
        container = g.BeginContainer()
        g.Transform = mtx
        g.FillPolygon(m_brush, m_points)
        g.EndContainer(container)
    End Sub
#End Region

#Region "operations"
#End Region
End Class
