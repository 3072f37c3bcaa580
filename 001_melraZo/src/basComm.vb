Option Strict Off
Option Explicit On

''' <summary>
''' Common values and helpers shared by the console lister and the import window.
''' </summary>
Module basComm
    ''' <summary>
    ''' Result of the last helper call that callers check, e.g. pChk_File.
    ''' </summary>
    Public Enum eRetCode
        ok = 0
        failed = -1
    End Enum

    Public pRetVal As eRetCode = eRetCode.ok

    Public Function pGetComputerName() As String
        Return System.Environment.MachineName
    End Function

    ''' <summary>
    ''' Version of the running program: "1.2.3", or with bolFull "1.2.3.4".
    ''' </summary>
    Public Function pGetAppVersion(Optional ByVal bolFull As Boolean = False) As String
        Dim wkVer As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        If bolFull = True Then
            Return wkVer.ToString(4)
        End If
        Return wkVer.ToString(3)
    End Function

    Public Function pIsAdministrator() As Boolean
        Try
            Dim wkPrincipal As New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent())
            Return wkPrincipal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Pads with spaces on the left up to intLen characters; longer text is kept whole.
    ''' </summary>
    Public Function pAddLeftSpace(ByVal strValue As String, ByVal intLen As Integer) As String
        Return strValue.PadLeft(intLen)
    End Function

    ''' <summary>
    ''' Pads with spaces on the right up to intLen characters; longer text is kept whole.
    ''' </summary>
    Public Function pAddRightSpace(ByVal strValue As String, ByVal intLen As Integer) As String
        Return strValue.PadRight(intLen)
    End Function

    ''' <summary>
    ''' True for Nothing or DBNull, and with bolEmpty also for an empty text.
    ''' </summary>
    Public Function IsNull(ByVal objValue As Object, ByVal bolEmpty As Boolean) As Boolean
        If objValue Is Nothing OrElse TypeOf objValue Is DBNull Then Return True
        Return bolEmpty AndAlso objValue.ToString.Length = 0
    End Function

    ''' <summary>
    ''' The value as a number; anything that is not numeric (Nothing, DBNull, text) gives 0.
    ''' </summary>
    Public Function pIn2Number(ByVal objValue As Object) As Double
        If IsNull(objValue, True) OrElse IsNumeric(objValue) = False Then Return 0
        Return CDbl(objValue)
    End Function
End Module
