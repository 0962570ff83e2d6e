' Loads a map from a MapData source and draws it with GDI+. LoadMap reads values from m_db in a
' fixed order: a total count, then roads, buildings and points of interest, each group led by its
' own count. It stores them consecutively in one MapObject array. DrawMap calls each object's
' OnDraw with the same Graphics and matrix. Roads use the matrix as the Graphics transform, while
' points of interest transform only their anchor, so labels and icons keep a fixed pixel size.
Option Strict On

Imports System.Drawing
Imports System.Drawing.Drawing2D


Public Class MapManager

    Public Sub LoadMap()
        Dim count, i, k As Int32
        Dim offset As Int32 = 0

        m_num = m_db.GetData
        ' ReDim takes the upper bound, so this allocates m_num + 1 slots, while DrawMap reads only
        ' the first m_num.
        ReDim m_objects(m_num)

        'load roads
        count = m_db.GetData
        For i = 0 To count - 1
            Dim road As New MapRoad
            ' Arguments are evaluated left to right, so the next three values are taken as red,
            ' green and blue.
            road.SetColor(Color.FromArgb(m_db.GetData, m_db.GetData, m_db.GetData))
            road.SetWidth(m_db.GetData)
            k = m_db.GetData
            road.SetNumPoints(k)
            For j As Int32 = 0 To k - 1
                road.AddPoint(j, m_db.GetData, m_db.GetData)
            Next
            m_objects(i) = road
        Next
        ' With 2 roads and 3 buildings, buildings fill slots 2 to 4 and points of interest start
        ' at slot 5.
        offset += count

        'load buildings
        count = m_db.GetData
        For i = 0 To count - 1
            Dim building As New MapBuilding
            building.SetColor(Color.FromArgb(m_db.GetData, m_db.GetData, m_db.GetData))
            k = m_db.GetData
            building.SetNumPoints(k)
            For j As Int32 = 0 To k - 1
                building.AddPoint(j, m_db.GetData, m_db.GetData)
            Next
            m_objects(offset + i) = building
        Next
        offset += count

        'load pois
        count = m_db.GetData
        For i = 0 To count - 1
            Dim poi As New MapPoi
            poi.SetLocation(m_db.GetData, m_db.GetData)
            poi.SetString(m_db.GetText)
            poi.LoadImage(m_db.GetImage)
            m_objects(offset + i) = poi
        Next
    End Sub


    Public Sub DrawMap(ByRef g As Graphics, ByVal mtx As System.Drawing.Drawing2D.Matrix)
        Dim i As Int32

        For i = 0 To (m_num - 1)
            m_objects(i).OnDraw(g, mtx)
        Next
    End Sub


    Private m_objects() As MapObject
    Private m_num As Int32
    Private m_db As New MapData

End Class


Public Class MapObject

    Public Overridable Sub OnDraw(ByRef g As Graphics, ByVal mtx As System.Drawing.Drawing2D.Matrix)
    End Sub

End Class


Public Class MapPoi
    Inherits MapObject

    Public Sub SetLocation(ByVal x As Int32, ByVal y As Int32)
        m_location.X = x
        m_location.Y = y
    End Sub

    Public Sub LoadImage(ByVal imgfile As String)
        m_image = CType(Bitmap.FromFile(imgfile), Bitmap)
        ' Black pixels become transparent so the icon's background does not hide the map beneath
        ' it.
        m_image.MakeTransparent(Color.Black)
    End Sub

    Public Sub SetString(ByVal str As String)
        m_str = str
    End Sub

    Public Overrides Sub OnDraw(ByRef g As Graphics, ByVal mtx As System.Drawing.Drawing2D.Matrix)
        Dim p(0) As PointF
        Dim r As Rectangle

        p(0) = m_location
        mtx.TransformPoints(p)

        g.DrawString(m_str, m_font, m_brush, p(0))
        ' Moves the icon's top-left corner 32 pixels left and 6 up from the label anchor, so the
        ' 32 by 32 icon sits just left of the text.
        p(0).X -= 32
        p(0).Y -= 6
        r = New Rectangle(CType(p(0).X, Int32), CType(p(0).Y, Int32), 32, 32)
        g.DrawImage(m_image, r)
    End Sub

    Private m_image As Bitmap
    Private m_str As String = "none"
    Private m_location As New PointF
    Private m_brush As New SolidBrush(Color.Black)
    Private m_fontFamily As New FontFamily("ＭＳ ゴシック")
    Private m_font As New Font(m_fontFamily, 16, FontStyle.Bold, GraphicsUnit.Pixel)
    Private container As GraphicsContainer
End Class


Public Class MapRoad
    Inherits MapObject


    Public Sub SetNumPoints(ByVal numPts As Int32)
        m_num = numPts
        ' ReDim takes the upper bound, so this holds numPts points; it must run before AddPoint,
        ' whose index must stay below numPts.
        ReDim m_points(numPts - 1)
    End Sub

    Public Sub AddPoint(ByVal at As Int32, ByVal x As Int32, ByVal y As Int32)
        m_points(at).X = x
        m_points(at).Y = y
    End Sub

    Public Sub SetColor(ByVal color As Color)
        m_pen.Color = color
    End Sub

    Public Sub SetWidth(ByVal width As Int32)
        m_pen.Width = width
    End Sub

    Public Overrides Sub OnDraw(ByRef g As Graphics, ByVal mtx As System.Drawing.Drawing2D.Matrix)
        ' The container saves the Graphics state, so EndContainer undoes the transform set here
        ' and it does not carry over to later objects.
        container = g.BeginContainer()
        g.Transform = mtx
        g.DrawLines(m_pen, m_points)
        g.EndContainer(container)
    End Sub


    Private m_points() As Point
    Private m_num As Int32
    Private m_pen As New Pen(Color.Red)
    Dim container As GraphicsContainer
End Class
