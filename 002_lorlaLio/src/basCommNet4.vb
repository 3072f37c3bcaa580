''' <summary>
''' Pauses while keeping the Windows Forms message loop running, and URL-decodes text, returning the
''' input unchanged if decoding throws.
''' </summary>
Module basCommNet4

	Public Sub pSleepDoEvents(mSec As Long)
		Dim t As Long
		' Sleeps in 10 ms slices: 25 runs t=0,10,20 for 30 ms; zero or negative skips the loop.
		For t = 0 To mSec - 1 Step 10
			System.Threading.Thread.Sleep(10)
			System.Windows.Forms.Application.DoEvents()
		Next

	End Sub 'pSleepDoEvents(Long)

	Public Function pURLDecode(strIn As String) As String
		Dim r As String

		r = strIn
		Try
			r = System.Net.WebUtility.UrlDecode(strIn)
		Catch ex As Exception
		End Try

		pURLDecode = r
	End Function 'pURLDecode(String) As String

End Module
