Imports System.Reflection
Imports System.Windows.Forms
Imports lorlaLio

''' <summary>
''' The import window as the program builds it, opened in the test process (an X display is
''' needed), with its controls and private members reached by name.
''' </summary>
Public Class WindowRun
    Implements IDisposable

    Public Shared ReadOnly AppPath As String = Path.GetDirectoryName(GetType(frmFileListCSVimport).Assembly.Location)
    Public Shared ReadOnly SettingPath As String = Path.Combine(AppPath, "AppSetting")
    Public ReadOnly Form As New frmFileListCSVimport

    ''' <summary>Opens the window; clearSettings first removes what earlier opens saved.</summary>
    Public Sub New(Optional clearSettings As Boolean = False)
        If clearSettings AndAlso Directory.Exists(SettingPath) Then Directory.Delete(SettingPath, True)
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Function Ctl(Of T)(name As String) As T
        Return CType(GetType(frmFileListCSVimport).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form), T)
    End Function

    Public Function Invoke(name As String, ParamArray args() As Object) As Object
        Return GetType(frmFileListCSVimport).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, args)
    End Function

    ''' <summary>The value for an eGetSave parameter: 0 gets, 1 saves.</summary>
    Public Shared Function GetSave(value As Integer) As Object
        Return [Enum].ToObject(GetType(frmFileListCSVimport).Assembly.GetType("lorlaLio.basCommForm+eGetSave", True), value)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then Form.Close()
        Application.DoEvents()
    End Sub
End Class
