' Two helpers: a pause that keeps the application responsive by processing events, and a URL
' decoder.
Option Strict Off
Option Explicit On

Imports System.Threading

Module basCommNet4
    Public Sub pSleepDoEvents(ByVal mSec As Long)
        Dim i As Long
        ' The pause rounds up to 10 ms steps: 25 gives i = 0, 10, 20, so three sleeps (30 ms).
        ' Zero or negative values skip the loop.
        For i = 0 To mSec - 1 Step 10
            Thread.Sleep(10)
            Application.DoEvents()
        Next i
    End Sub


    Public Function pURLDecode(ByVal strIn As String) As String
        Dim w As String
        ' Preset to the input so a decode that throws returns the original string.
        w = strIn
        Try
            w = System.Net.WebUtility.UrlDecode(strIn)
        Catch ex As Exception
        End Try
        pURLDecode = w
    End Function

End Module
