<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests do with the programs' windows as a user would: answer a modal dialog and
''' look at what a form paints.
''' </summary>
Friend Module Ui

    ''' <summary>
    ''' Answers the next modal dialog from inside its modal loop: once it is open and has the
    ''' focus, its form is handed to answer. The second's wait lets Mono's file dialog finish
    ''' the thumbnails of the folder's pictures: closing it before they are done deadlocks.
    ''' </summary>
    Sub Answer(ByVal answer As Action(Of Form))
        Dim wait As New Timer With {.Interval = 1000}
        AddHandler wait.Tick, Sub()
                                  Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.ContainsFocus)
                                  If dialog IsNot Nothing Then
                                      wait.Dispose()
                                      answer(dialog)
                                  End If
                              End Sub
        wait.Start()
    End Sub

    ''' <summary>
    ''' Types file into the next file dialog's name box and presses Open or Save. Mono's file
    ''' dialog opens in the folder it showed last; where that is gone, it falls back to the
    ''' desktop folder, and stops on a message box where that is missing too.
    ''' </summary>
    Sub ChooseFile(ByVal file As String)
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        Answer(Sub(dialog)
                   dialog.Controls.OfType(Of ComboBox)().First(Function(box) box.Focused).Text = file
                   dialog.AcceptButton.PerformClick()
               End Sub)
    End Sub

    ''' <summary>A private field of a program's form, such as the state that a job sets.</summary>
    Function Field(ByVal form As Form, ByVal name As String) As Object
        Return form.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Function Painted(ByVal form As Form, ByVal size As Integer) As Bitmap
        Dim picture As New Bitmap(size, size)
        form.DrawToBitmap(picture, New Rectangle(0, 0, size, size))
        Return picture
    End Function

    Function Count(ByVal picture As Bitmap, ByVal colour As Color) As Integer
        Dim n As Integer = 0
        For x As Integer = 0 To picture.Width - 1
            For y As Integer = 0 To picture.Height - 1
                If picture.GetPixel(x, y).ToArgb() = colour.ToArgb() Then n += 1
            Next
        Next
        Return n
    End Function

End Module
