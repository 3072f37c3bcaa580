Namespace My
    ''' <summary>
    ''' The compiler supplies My.Application for MyType WindowsForms; this sets the window it opens.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.lorlaLio.frmFileListCSVimport
        End Sub
    End Class
End Namespace
