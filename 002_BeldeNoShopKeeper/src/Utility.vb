''' <summary>
''' Counts one per UTF-16 unit whose high byte is zero and two otherwise, so "a中" gives 3.
''' </summary>
Public Class Utility
  Public Shared Function GetByteCount(ByVal Text As String) As Integer
    Dim Bytes As Byte()
    Dim i, BCount As Integer
    Bytes = System.Text.Encoding.Unicode.GetBytes(Text)
    For i = 1 To Text.Length
      If Bytes(i * 2 - 1) > 0 Then
        BCount += 2
      Else
        BCount += 1
      End If
    Next
    Return BCount
  End Function

End Class
