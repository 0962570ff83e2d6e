''' <summary>
''' The map viewer as the program joins Form1, MapManager and MapData.
''' </summary>
Public Class MapTests

    Private Shared ReadOnly Background As Color = Color.FromArgb(238, 241, 169)

    ''' <summary>Presses each key as the form receives it; a press paints at once.</summary>
    Private Shared Sub Press(ByVal map As GDIPlus.Form1, ByVal ParamArray keys() As Keys)
        For Each key In keys
            ' OnKeyDown is protected, so it is found by reflection on Form and invoked on the
            ' instance; the call dispatches virtually, so Form1's handling runs without the window
            ' needing keyboard focus.
            GetType(Form).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(map, {New KeyEventArgs(key)})
        Next
    End Sub

    Private Shared Function View(ByVal map As GDIPlus.Form1, ByVal field As String) As Single
        ' Ui.Field fetches the private instance field by name, and CSng turns the boxed value into
        ' a Single to match the Single literals in the asserts.
        Return CSng(Ui.Field(map, field))
    End Function

    Private Shared Sub AssertMapAndFrame(ByVal view As Bitmap)
        ' The midpoints of the top and left edges of a 320 square must both be red, so the frame
        ' runs along the painted area's border.
        Assert.Equal(Color.Red.ToArgb(), view.GetPixel(160, 1).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), view.GetPixel(1, 160).ToArgb())
        ' Each colour needs more than 50 exactly matching pixels, and its name is the failure
        ' message, so a miss shows which colour is absent.
        For Each colour In {Background, Color.FromArgb(192, 192, 192), Color.FromArgb(192, 255, 192), Color.FromArgb(255, 192, 192), Color.Red}
            Assert.True(Count(view, colour) > 50, colour.ToString())
        Next
    End Sub

    <Fact>
    Public Sub StartPaintsTheMapInItsFrame()
        Using map As New GDIPlus.Form1()
            map.Show()
            AssertMapAndFrame(Painted(map, 320))
        End Using
    End Sub

    <Fact>
    Public Sub KeysMoveTurnAndZoomTheViewOneStepAPress()
        Using map As New GDIPlus.Form1()
            map.Show()
            Press(map, Keys.Right, Keys.Down)
            Assert.Equal({330.0F, 330.0F}, {View(map, "m_posX"), View(map, "m_posY")})
            ' Turned by 10 degrees, Left moves along the turned screen axis.
            Press(map, Keys.X, Keys.Left)
            Assert.Equal(10.0F, View(map, "m_rot"))
            ' Left moves 10 units along the turned x axis: at 10 degrees, π/18 radians, X drops by
            ' 10·cos ≈ 9.848 to about 320.152 and Y rises by 10·sin ≈ 1.736 to about 331.736,
            ' checked to three decimals.
            Assert.Equal(330 - 10 * Math.Cos(Math.PI / 18), View(map, "m_posX"), 3)
            Assert.Equal(330 + 10 * Math.Sin(Math.PI / 18), View(map, "m_posY"), 3)
            Press(map, Keys.Z)
            Assert.Equal(0.0F, View(map, "m_rot"))
            Press(map, Keys.Q, Keys.Q, Keys.A)
            ' Two Q presses and one A net one step up; five decimal places absorb Single rounding
            ' in the repeated steps.
            Assert.Equal(1.1F, View(map, "m_zoom"), 5)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomStaysBetweenHalfAndDouble()
        Using map As New GDIPlus.Form1()
            map.Show()
            ' Twelve presses are more than the zoom can take, so the asserted 2.0 is the upper
            ' clamp, and sixteen A presses likewise end on the lower clamp.
            Press(map, Enumerable.Repeat(Keys.Q, 12).ToArray())
            Assert.Equal(2.0F, View(map, "m_zoom"))
            Press(map, Enumerable.Repeat(Keys.A, 16).ToArray())
            Assert.Equal(0.5F, View(map, "m_zoom"))
        End Using
    End Sub

    <Fact>
    Public Sub TurnWrapsWithinZeroTo360()
        Using map As New GDIPlus.Form1()
            map.Show()
            Press(map, Keys.Z)
            Assert.Equal(350.0F, View(map, "m_rot"))
            Press(map, Keys.X)
            ' 360 itself is kept rather than folded to 0; only a value beyond 360 wraps, so 370
            ' becomes 10.
            Assert.Equal(360.0F, View(map, "m_rot"))
            Press(map, Keys.X)
            Assert.Equal(10.0F, View(map, "m_rot"))
        End Using
    End Sub

    <Fact>
    Public Sub SnapshotSavesTheView320By320()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "GDIPlusTests")).FullName
        Dim snapshot As String = Path.Combine(folder, "snapshot.bmp")
        Using map As New GDIPlus.Form1()
            map.Show()
            ' The answer is queued before the click because the Save dialog is modal: PerformClick
            ' returns only after it closes, and the timer in Ui.Answer fires inside its modal
            ' loop.
            ChooseFile(snapshot)
            map.MenuItem2.PerformClick()
        End Using
        ' Disposing the Bitmap releases its hold on the file, which Directory.Delete needs
        ' afterwards.
        Using saved As New Bitmap(snapshot)
            Assert.Equal(New Size(320, 320), saved.Size)
            AssertMapAndFrame(saved)
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub PrintSendsThePageToTheDefaultPrinter()
        Dim printed As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim before As Integer = If(Directory.Exists(printed), Directory.GetFiles(printed).Length, 0)
        Using map As New GDIPlus.Form1()
            map.Show()
            map.MenuItem3.PerformClick()
        End Using
        Dim waited As Integer = 0
        ' Printing finishes outside this process, so the folder is polled every half second for up
        ' to 30 seconds until a new file appears.
        While waited < 30000 AndAlso Not (Directory.Exists(printed) AndAlso Directory.GetFiles(printed).Length > before)
            Threading.Thread.Sleep(500)
            waited += 500
        End While
        Assert.True(Directory.GetFiles(printed).Length > before, "a new PDF in ~/PDF")
    End Sub

    <Fact>
    Public Sub MapDataHoldsItsSectionsInReadingOrder()
        Dim data As New GDIPlus.MapData()
        ' GetData returns consecutive integers; the first is the total number of objects across
        ' the three sections.
        Dim total As Integer = data.GetData()
        Dim objects As Integer = 0
        For section As Integer = 1 To 3
            Dim count As Integer = data.GetData()
            objects += count
            For i As Integer = 1 To count
                If section = 3 Then
                    ' A section-3 object is two integers, then a non-empty text and a file name
                    ' ending in .bmp.
                    data.GetData()
                    data.GetData()
                    Assert.NotEqual("", data.GetText())
                    Assert.EndsWith(".bmp", data.GetImage())
                    Continue For
                End If
                For Each channel In {data.GetData(), data.GetData(), data.GetData()}
                    Assert.InRange(channel, 0, 255)
                Next
                ' Only section 1 has this extra integer, from 1 to 20, before the point count.
                If section = 1 Then Assert.InRange(data.GetData(), 1, 20)
                Dim points As Integer = data.GetData()
                For p As Integer = 1 To points * 2
                    Assert.InRange(data.GetData(), 0, 640)
                Next
            Next
        Next
        Assert.Equal(63, total)
        Assert.Equal(total, objects)
        ' Once every value is read, each of the three getters throws IndexOutOfRangeException.
        Assert.Throws(Of IndexOutOfRangeException)(Function() data.GetData())
        Assert.Throws(Of IndexOutOfRangeException)(Function() data.GetText())
        Assert.Throws(Of IndexOutOfRangeException)(Function() data.GetImage())
    End Sub

End Class
