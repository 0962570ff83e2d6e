''' <summary>
''' The clock as the program makes it. Each test starts as a first run, with no HKCU\GDIWatch
''' key, and puts back what the key held before.
''' </summary>
Public Class WatchTests
    Implements IDisposable

    ''' <summary>
    ''' Snapshot of the key's values before the test, left Nothing when there was no key; Dispose
    ''' uses it to choose between restoring the values and leaving the key deleted.
    ''' </summary>
    Private ReadOnly m_before As Dictionary(Of String, Object)
    ''' <summary>A folder of the tests' own, deleted after each test.</summary>
    Private ReadOnly m_folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "GDIWatchTests")).FullName
    ''' <summary>
    ''' A one-pixel lime bitmap, so more than 10000 lime pixels in a 160 by 160 painting show the
    ''' clock drew it stretched over the face.
    ''' </summary>
    Private ReadOnly m_picture As String = Path.Combine(m_folder, "lime.bmp")

    Public Sub New()
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("GDIWatch")
        If key IsNot Nothing Then
            ' GetValue keeps each value's type, string or integer, so SetValue in Dispose writes
            ' it back with the same registry kind.
            m_before = key.GetValueNames().ToDictionary(Function(name) name, Function(name) key.GetValue(name))
            key.Close()
        End If
        ' False keeps a first run, with no key, from throwing.
        Registry.CurrentUser.DeleteSubKeyTree("GDIWatch", False)
        Using lime As New Bitmap(1, 1)
            lime.SetPixel(0, 0, Color.Lime)
            lime.Save(m_picture, Imaging.ImageFormat.Bmp)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Whatever the test or the clock wrote is removed before the snapshot goes back.
        Registry.CurrentUser.DeleteSubKeyTree("GDIWatch", False)
        If m_before IsNot Nothing Then
            Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("GDIWatch")
            For Each value In m_before
                key.SetValue(value.Key, value.Value)
            Next
            key.Close()
        End If
        Directory.Delete(m_folder, True)
    End Sub

    ''' <summary>Stores state as SaveStateInfo writes it, with the hands at their defaults.</summary>
    Private Sub Store(ByVal ring As Color, ByVal picture As String)
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("GDIWatch")
        For Each hand In {"hourColor", "minuteColor", "secondColor"}
            ' Colours are stored as the decimal text of their ARGB value, so Red is stored as
            ' "-65536".
            key.SetValue(hand, CStr(Color.Red.ToArgb()))
        Next
        key.SetValue("ringColor", CStr(ring.ToArgb()))
        key.SetValue("imageFile", picture)
        ' The position is stored as integers, unlike the colours.
        key.SetValue("posX", 30)
        key.SetValue("posY", 40)
        key.Close()
    End Sub

    Private Shared Function PenColour(ByVal clock As GDIWatch.Form1, ByVal pen As String) As Integer
        ' The private field must hold a Pen; its colour is compared as ARGB.
        Return CType(Field(clock, pen), Pen).Color.ToArgb()
    End Function

    <Fact>
    Public Sub FirstStartPaintsDefaultRingHandsAndPicture()
        Using clock As New GDIWatch.Form1()
            clock.Show()
            Dim face As Bitmap = Painted(clock, 160)
            ' At x 2, mid-height of the 160 painting, the pixel lies on the ring, which is yellow
            ' by default.
            Assert.Equal(Color.Yellow.ToArgb(), face.GetPixel(2, 80).ToArgb())
            Assert.True(Count(face, Color.White) > 10000, "the blank default picture fills the circle")
            Assert.True(Count(face, Color.Red) > 100, "the hands and the date")
        End Using
    End Sub

    <Fact>
    Public Sub PictureFromTheOpenDialogBecomesTheFace()
        Using clock As New GDIWatch.Form1()
            clock.Show()
            Dim text As String = Path.Combine(m_folder, "notes.txt")
            File.WriteAllText(text, "no picture")
            ' A text file chosen in the picture dialog must fail to load and leave the white
            ' default face.
            ChooseFile(text)
            clock.MenuItem1.PerformClick()
            Assert.True(Count(Painted(clock, 160), Color.White) > 10000, "a file that is no picture keeps the face")
            ChooseFile(m_picture)
            clock.MenuItem1.PerformClick()
            Assert.True(Count(Painted(clock, 160), Color.Lime) > 10000)
        End Using
    End Sub

    <Fact>
    Public Sub ColourFromTheColourDialogGoesToItsHandOrRing()
        Using clock As New GDIWatch.Form1()
            clock.Show()
            ' The colour dialog opens on black; OK takes it.
            For Each item In {clock.MenuItem4, clock.MenuItem5, clock.MenuItem6, clock.MenuItem7}
                ' Queued before the click, since PerformClick returns only once the modal colour
                ' dialog closes; the answer finds the OK button by its text.
                Answer(Sub(dialog) dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick())
                item.PerformClick()
            Next
            For Each pen In {"m_hourPen", "m_minutePen", "m_secondPen", "m_ringPen"}
                Assert.Equal(Color.Black.ToArgb(), PenColour(clock, pen))
            Next
            ' The ring pixel checked in the first test now shows the chosen black.
            Assert.Equal(Color.Black.ToArgb(), Painted(clock, 160).GetPixel(2, 80).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub FrameSwitchesTheBorderOnAndOff()
        Using clock As New GDIWatch.Form1()
            clock.Show()
            clock.MenuItem3.PerformClick()
            Assert.Equal(FormBorderStyle.Fixed3D, clock.FormBorderStyle)
            ' Each click flips the border between Fixed3D and None.
            clock.MenuItem3.PerformClick()
            Assert.Equal(FormBorderStyle.None, clock.FormBorderStyle)
        End Using
    End Sub

    <Fact>
    Public Sub StoredStateComesBackAndIsSavedAgainOnClosing()
        ' State is stored before the form is built so that loading the form reads it.
        Store(Color.Blue, m_picture)
        Using clock As New GDIWatch.Form1()
            clock.Show()
            Dim face As Bitmap = Painted(clock, 160)
            Assert.Equal(Color.Blue.ToArgb(), face.GetPixel(2, 80).ToArgb())
            Assert.True(Count(face, Color.Lime) > 10000)
            Assert.Equal(New Point(30, 40), clock.Location)
            ' The key is removed while the clock is open, so the values found after Close can only
            ' come from saving on closing.
            Registry.CurrentUser.DeleteSubKeyTree("GDIWatch")
            ' Close is called explicitly because the assertions after the Using depend on what
            ' closing writes.
            clock.Close()
        End Using
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("GDIWatch")
        Assert.Equal(CStr(Color.Blue.ToArgb()), key.GetValue("ringColor"))
        Assert.Equal(m_picture, key.GetValue("imageFile"))
        Assert.Equal(30, key.GetValue("posX"))
        Assert.Equal(40, key.GetValue("posY"))
    End Sub

    <Fact>
    Public Sub StoredPictureThatFailsToLoadKeepsWhatWasReadBeforeIt()
        Store(Color.Blue, Path.Combine(m_folder, "missing.bmp"))
        Using clock As New GDIWatch.Form1()
            clock.Show()
            Dim face As Bitmap = Painted(clock, 160)
            Assert.Equal(Color.Blue.ToArgb(), face.GetPixel(2, 80).ToArgb())
            ' The missing picture leaves the white default face, while the ring colour and
            ' position read from the key still apply.
            Assert.True(Count(face, Color.White) > 10000, "the default picture stays")
            Assert.Equal(New Point(30, 40), clock.Location)
        End Using
    End Sub

End Class
