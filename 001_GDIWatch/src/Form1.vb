' Draws a 160-pixel round clock face: a bitmap clipped to a circle, a ring, the current month and
' day, and hour, minute and second hands. A timer repaints it, and menu handlers change pen
' colors, swap the background bitmap or toggle the window frame. Colors, image path and window
' position are written under the current user's GDIWatch registry key on closing, and OnLoad reads
' them back before placing the form. OnPaint copies the form's location into m_posX and m_posY, so
' the saved position is the one at the last paint.
Imports Microsoft.Win32

Public Class Form1

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private m_hourPen As New Pen(Color.Red, 5)
    Private m_minutePen As New Pen(Color.Red, 5)
    Private m_secondPen As New Pen(Color.Red, 2)
    Private m_ringPen As New Pen(Color.Yellow, 6)
    ''' <summary>
    ''' Background for the face, loaded from default.bmp relative to the working directory when the
    ''' form is built, and later replaced from the menu or from the registry path.
    ''' </summary>
    Private m_image As New Bitmap("default.bmp")
    ''' <summary>
    ''' Path written to the registry; it stays "none" until a bitmap is chosen or restored.
    ''' </summary>
    Private m_imageFile As String = "none"

    Private m_fontFamily As New FontFamily("Impact")
    Private m_font As New Font(m_fontFamily, 24, FontStyle.Bold, GraphicsUnit.Pixel)
    Private m_brush As New SolidBrush(Color.Red)
    Private m_str As String = "none"
    Private m_format As New StringFormat

    Private m_flagFrame As Boolean
    Private m_path As New Drawing2D.GraphicsPath
    Private m_region As New Region

    ''' <summary>
    ''' Last painted window position: filled by GetStateInfo, refreshed in OnPaint and written by
    ''' SaveStateInfo.
    ''' </summary>
    Private m_posX As Integer
    Private m_posY As Integer

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        ' The ellipse fills the same 160 by 160 box that OnPaint draws into, and the region built
        ' from it becomes the clip for every paint.
        m_path.StartFigure()
        m_path.AddEllipse(0, 0, 160, 160)
        m_path.CloseFigure()
        m_region.MakeEmpty()
        m_region.Union(m_path)


        ' フォームの描画が最適化されるように
        ' コントロールスタイルに適切な値を設定する。
        ' 
        ' 詳細は、DoubleBuffer及びUserPaintスタイルの
        ' Control classの項を参照のこと。
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)

        ' タイトルバー及びフレームなし
        ' フォームをタスクバーに表示しない
        ' とするならContextMenuにフレームON/OFFを
        ' 付加する必要がある       
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        m_flagFrame = False

        ' Inset keeps the 6-pixel ring stroke inside the ellipse, so the circular clip does not
        ' cut off its outer half.
        m_ringPen.Alignment = Drawing2D.PenAlignment.Inset
        m_format.Alignment = StringAlignment.Center

        m_posX = 0
        m_posY = 0

        ' GetStateInfo may replace the zero position, so the location is assigned only after it
        ' runs.
        GetStateInfo()
        Me.Location = New Point(m_posX, m_posY)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim G As Graphics = e.Graphics

        G.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        ' This statement is used to clip the outside of
        ' the ellipse.
        G.SetClip(m_region, Drawing2D.CombineMode.Replace)

        ' The bitmap is scaled to 160 by 160 whatever its size, using the bicubic mode set above.
        G.DrawImage(m_image, 0, 0, 160, 160)
        G.DrawEllipse(m_ringPen, 0, 0, 160, 160)

        Dim min, hour As Single
        Dim minX, minY As Single
        Dim hourX, hourY As Single
        Dim secX, secY As Single
        Dim sec As Single

        Dim time As DateTime = Now
        Dim month As Int32 = time.Month
        Dim day As Int32 = time.Day
        ' For example, March 5 gives "3.5", centred horizontally on x = 80 by the Center
        ' alignment.
        m_str = month & "." & day
        G.DrawString(m_str, m_font, m_brush, 80, 110, m_format)

        sec = time.Second
        min = time.Minute
        hour = time.Hour

        ' The angle in degrees is 90 minus 6 per minute, converted with 3.14 as pi. At 15 minutes
        ' the angle is 0, so the tip lands at (155, 80) and points to three o'clock. Y is negated
        ' because screen Y grows downward.
        minX = System.Math.Cos((90 - min * 6) / 180 * 3.14) * 75
        minY = System.Math.Sin((90 - min * 6) / 180 * 3.14) * 75
        G.DrawLine(m_minutePen, 80, 80, minX + 80, -minY + 80)

        ' The hour hand moves 30 degrees per hour plus half a degree per minute. At 3:30 the angle
        ' is 90 - 105 = -15, just below three o'clock. Hours 12 to 23 give angles 360 degrees
        ' further round, which point the same way.
        hourX = System.Math.Cos((90 - (hour * 30 + min * 30 / 60)) / 180 * 3.14) * 60
        hourY = System.Math.Sin((90 - (hour * 30 + min * 30 / 60)) / 180 * 3.14) * 60
        G.DrawLine(m_hourPen, 80, 80, hourX + 80, -hourY + 80)

        secX = System.Math.Cos((90 - sec * 6) / 180 * 3.14) * 75
        secY = System.Math.Sin((90 - sec * 6) / 180 * 3.14) * 75
        G.DrawLine(m_secondPen, 80, 80, secX + 80, -secY + 80)

        m_posX = Me.Location.X
        m_posY = Me.Location.Y

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Update forces the invalidated face to repaint at once instead of waiting for a queued
        ' paint.
        Me.Invalidate()
        Me.Update()
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim cD As New ColorDialog()
        If cD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_hourPen.Color = cD.Color
        End If
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim cD As New ColorDialog()
        If cD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_minutePen.Color = cD.Color
        End If
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Dim cD As New ColorDialog()
        If cD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_secondPen.Color = cD.Color
        End If
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        Dim cD As New ColorDialog()
        If cD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_ringPen.Color = cD.Color
        End If
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' m_flagFrame mirrors the current border, so each click switches between no frame and a 3D
        ' frame.
        If m_flagFrame = False Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D
            m_flagFrame = True
        Else
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            m_flagFrame = False
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim ofd As New OpenFileDialog

        ofd.InitialDirectory = "c:\"
        ofd.Filter = "bmp files (*.bmp)|*.bmp|All files (*.*)|*.*"
        ' Index 2 preselects the All files filter.
        ofd.FilterIndex = 2
        ofd.RestoreDirectory = True

        ' A file that is no picture leaves the face and its stored file as they were.
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                ' The new bitmap is loaded before the old one is disposed, so a failed load leaves
                ' the current face usable.
                Dim image As New Bitmap(ofd.FileName())
                m_image.Dispose()
                m_image = image
                m_imageFile = ofd.FileName()
            Catch
            End Try
        End If

    End Sub

    Private Sub SaveStateInfo()
        Dim key As RegistryKey
        key = Registry.CurrentUser.CreateSubKey("GDIWatch")
        ' Colors are stored as the decimal string of their ARGB integer, and GetStateInfo turns
        ' them back into colors through Color.FromArgb.
        key.SetValue("hourColor", CStr(m_hourPen.Color.ToArgb()))
        key.SetValue("minuteColor", CStr(m_minutePen.Color.ToArgb()))
        key.SetValue("secondColor", CStr(m_secondPen.Color.ToArgb()))
        key.SetValue("ringColor", CStr(m_ringPen.Color.ToArgb()))
        key.SetValue("imageFile", m_imageFile)
        key.SetValue("posX", m_posX)
        key.SetValue("posY", m_posY)
        key.Close()
    End Sub

    Private Sub GetStateInfo()
        Dim key As RegistryKey

        key = Registry.CurrentUser
        Try
            ' If the key or any value is missing or fails to convert, the exception is swallowed.
            ' Values assigned before the failure stay, and later ones keep their defaults.
            key = key.OpenSubKey("GDIWatch")
            m_hourPen.Color = Color.FromArgb(key.GetValue("hourColor"))
            m_minutePen.Color = Color.FromArgb(key.GetValue("minuteColor"))
            m_secondPen.Color = Color.FromArgb(key.GetValue("secondColor"))
            m_ringPen.Color = Color.FromArgb(key.GetValue("ringColor"))
            m_posX = key.GetValue("posX")
            m_posY = key.GetValue("posY")

            m_imageFile = New String(CType(key.GetValue("imageFile"), Char()))
            ' If the stored path cannot be loaded, m_imageFile still holds it while m_image keeps
            ' the earlier bitmap.
            m_image = New Bitmap(m_imageFile)
        Catch
        End Try
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Saving runs on every close, so the next OnLoad restores this state.
        SaveStateInfo()
    End Sub
End Class
