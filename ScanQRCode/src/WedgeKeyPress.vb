Imports System.Text

''' <summary>
''' Types what a scanner sent into the active window as keystrokes, as a keyboard wedge does.
''' </summary>
Public Class WedgeKeyPress
    ' These characters mean keys or groups to SendKeys; in braces they are typed as they are.
    Private Const SendKeysSpecial As String = "+^%~(){}[]"

    Public Shared Sub ConvertWedgeChars(ByVal data As Byte(), ByVal enc As Encoding)
        Dim keys As New StringBuilder()
        For Each c As Char In enc.GetString(data)
            If SendKeysSpecial.IndexOf(c) >= 0 Then
                keys.Append("{"c).Append(c).Append("}"c)
            Else
                keys.Append(c)
            End If
        Next
        SendKeys.SendWait(keys.ToString())
    End Sub
End Class
