''' <summary>
''' A scrollable, rotatable, zoomable map viewer that shows a circular window onto the map.
''' OnKeyDown sets a one-shot flag for each recognised key and forces an immediate repaint. OnPaint
''' applies and clears those flags to update position, rotation and zoom, then calls DoDrawing.
''' DoDrawing clips to the circle, builds the view matrix and hands it to MapManager.DrawMap. OnLoad
''' must run first, since it sets the starting view, loads the map and builds the circle. The same
''' DoDrawing output is reused for saving a bitmap and for printing.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "member"
    ''' <summary>
    ''' Loaded once in OnLoad and drawn with the current view matrix on every DoDrawing call.
    ''' </summary>
    Private m_map As MapManager = New MapManager()

    ''' <summary>
    ''' Pending-action flags: OnKeyDown sets them and OnPaint applies each one once and then clears
    ''' it, so several presses before a paint count as one step.
    ''' </summary>
    Private m_l As Boolean
    Private m_r As Boolean
    Private m_u As Boolean
    Private m_d As Boolean
    Private m_z As Boolean
    Private m_x As Boolean
    Private m_q As Boolean
    Private m_a As Boolean

    ''' <summary>
    ''' View centre in map coordinates; m_rot is in degrees and wrapped near 0–360, and m_zoom is
    ''' clamped to 0.5–2.0 in OnPaint.
    ''' </summary>
    Private m_posX As Single
    Private m_posY As Single
    Private m_rot As Single
    Private m_zoom As Single

    ''' <summary>
    ''' Reused on every paint; m_path is the circle used both for the clip region and for the red
    ''' frame.
    ''' </summary>
    Private m_mtx As Drawing2D.Matrix = New Drawing2D.Matrix()
    Private m_path As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
    Private m_region As Region = New Region()
#End Region

#Region "override"
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' 初期値を設定
        m_posX = 320
        m_posY = 320
        m_rot = 0
        m_zoom = 1.0F

        ' マップの読み込み
        m_map.LoadMap()

        ' クリッピングリージョンを作成
        m_path.StartFigure()
        ' A 320×320 ellipse at the origin is a circle centred on (160,160), the same point the
        ' view matrix moves the view centre to.
        m_path.AddEllipse(0, 0, 320, 320)
        m_path.CloseFigure()

        ' A new Region covers everything, so it is emptied before the union to leave exactly the
        ' circle.
        m_region.MakeEmpty()
        m_region.Union(m_path)

        ' With these styles all painting goes through OnPaint into an off-screen buffer.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Degrees to radians, so Math.Cos and Math.Sin can be used.
        Dim rot As Double = m_rot * 3.141592 / 180

        ' 位置を更新
        If m_l Then
            m_posX = CType(m_posX - 10.0 * Math.Cos(-rot), Single)
            m_posY = CType(m_posY - 10.0 * Math.Sin(-rot), Single)
            m_l = False
        End If
        If m_r Then
            m_posX = CType(m_posX + 10.0 * Math.Cos(-rot), Single)
            m_posY = CType(m_posY + 10.0 * Math.Sin(-rot), Single)
            m_r = False
        End If
        If m_u Then
            m_posX = CType(m_posX + 10.0 * Math.Sin(-rot), Single)
            m_posY = CType(m_posY - 10.0 * Math.Cos(-rot), Single)
            m_u = False
        End If
        If m_d Then
            m_posX = CType(m_posX - 10.0 * Math.Sin(-rot), Single)
            m_posY = CType(m_posY + 10.0 * Math.Cos(-rot), Single)
            m_d = False
        End If
        ' 10° per press with wrap-around; only values above 360 are wrapped, so 350+10 stays at
        ' 360, which draws the same as 0.
        If m_z Then
            m_rot = m_rot - 10.0F
            If m_rot < 0.0F Then
                m_rot = 360.0F + m_rot
            End If
            m_z = False
        End If
        If m_x Then
            m_rot = m_rot + 10.0F
            If m_rot > 360.0F Then
                m_rot = m_rot - 360.0F
            End If
            m_x = False
        End If
        ' Zoom changes by 0.1 per press and is clamped to 0.5–2.0 in both directions.
        If m_q Then
            m_zoom = CType(m_zoom + 0.1, Single)
            If m_zoom > 2.0 Then
                m_zoom = 2.0F
            End If
            m_q = False
        End If
        If m_a Then
            m_zoom = CType(m_zoom - 0.1, Single)
            If m_zoom < 0.5 Then
                m_zoom = 0.5F
            End If
            m_a = False
        End If

        ' 描画本体へ
        DoDrawing(e.Graphics)
    End Sub

    ''' <summary>
    ''' Shared by the screen, bitmap export and printing, so each of them renders the same 320×320
    ''' circular view.
    ''' </summary>
    Protected Sub DoDrawing(ByRef g As Graphics)
        ' クリッピングを適用
        g.SetClip(m_region, Drawing2D.CombineMode.Replace)

        ' 座標変換を設定
        m_mtx.Reset()
        ' Order matters: the view centre is moved to the origin, scaled, rotated about it, then
        ' moved to the circle centre. With pos (320,320), zoom 1 and rot 0, map point (320,320)
        ' ends at (160,160).
        m_mtx.Translate(-m_posX, -m_posY, Drawing2D.MatrixOrder.Append)
        m_mtx.Scale(m_zoom, m_zoom, Drawing2D.MatrixOrder.Append)
        m_mtx.Rotate(m_rot, Drawing2D.MatrixOrder.Append)
        m_mtx.Translate(160.0F, 160.0F, Drawing2D.MatrixOrder.Append)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        ' 背景をクリア
        g.Clear(Color.FromArgb(238, 241, 169))

        ' マップを描画
        m_map.DrawMap(g, m_mtx)

        ' 座標変換を戻して枠を描画
        g.ResetTransform()
        Using framePen As New Pen(Color.Red, 3.0F)
            g.DrawPath(framePen, m_path)
        End Using
    End Sub

    ''' <summary>
    ''' Keys other than these eight trigger no repaint. Invalidate followed by Update paints at
    ''' once, so the flag is consumed before the next key event arrives.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        Dim redraw As Boolean = False
        If e.KeyCode = Keys.Left Then
            m_l = True
            redraw = True
        End If
        If e.KeyCode = Keys.Right Then
            m_r = True
            redraw = True
        End If
        If e.KeyCode = Keys.Up Then
            m_u = True
            redraw = True
        End If
        If e.KeyCode = Keys.Down Then
            m_d = True
            redraw = True
        End If
        If e.KeyCode = Keys.Z Then
            m_z = True
            redraw = True
        End If
        If e.KeyCode = Keys.X Then
            m_x = True
            redraw = True
        End If
        If e.KeyCode = Keys.Q Then
            m_q = True
            redraw = True
        End If
        If e.KeyCode = Keys.A Then
            m_a = True
            redraw = True
        End If

        If redraw = True Then
            Me.Invalidate()
            Me.Update()
        End If
    End Sub
#End Region

#Region "click event"
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim sfd As SaveFileDialog = New SaveFileDialog()
        sfd.Filter = "bmp files (*.bmp)|*.bmp|All files (*.*)|*.*"
        ' 一番最初に表示されるインデックスの位置(最初は1)
        sfd.FilterIndex = 1
        ' ダイアログボックスを閉じる前に以前の
        ' カレントディレクトリを復元する
        sfd.RestoreDirectory = True

        If sfd.ShowDialog() = DialogResult.OK Then
            ' 320×320 matches the circle's bounding box, so the whole view fits on the bitmap.
            Using bmp As Bitmap = New Bitmap(320, 320), g As Graphics = Graphics.FromImage(bmp)
                DoDrawing(g)
                bmp.Save(sfd.FileName)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Draws with the same pixel-sized values into the page Graphics; HasMorePages is not set, so
    ''' one page is printed.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        DoDrawing(e.Graphics)
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        PrintDocument1.Print()
    End Sub
#End Region

#Region "others"
#End Region
End Class
