Imports System.Text

''' <summary>
''' Shifts each character of a string of up to eight characters by the byte at the same position in
''' myKey, and wraps the result within its own class of lowercase letters, uppercase letters or
''' digits; Encode adds the shift and Decode subtracts it.
''' </summary>
Public Class SecureGroup
  ' Key placeholder: eight shift values
  Shared myKey() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}

  Public Shared Function Decode(ByVal inputStr As String)
    If String.IsNullOrEmpty(inputStr) Then Return ""
    ' The key holds one shift per position, so longer inputs would index past it; they yield eight
    ' "!" characters instead.
    If inputStr.Length > 8 Then Return "!!!!!!!!"
    Dim btTestString As Byte() = ASCIIEncoding.ASCII.GetBytes(inputStr)
    Dim innerBuff(btTestString.Length - 1) As Byte
    For i As Integer = 0 To btTestString.Length - 1
      Dim ascCode As Int16 = Convert.ToInt16(btTestString(i))
      Dim secret As Integer = myKey(i)
      Dim decryptCode As Integer = ascCode - secret
      If ascCode >= 97 AndAlso ascCode <= 122 Then
        If decryptCode < 97 Then
          ' Values that fall below the range wrap to its top. With a shift of 3, 'a' (97) gives
          ' 94, and 122-(97-94)+1 = 120, which is 'x'.
          innerBuff(i) = Convert.ToByte(122 - (97 - decryptCode) + 1)
        Else
          innerBuff(i) = Convert.ToByte(decryptCode)
        End If
      ElseIf ascCode >= 65 AndAlso ascCode <= 90 Then
        If decryptCode < 65 Then
          innerBuff(i) = Convert.ToByte(90 - (65 - decryptCode) + 1)
        Else
          innerBuff(i) = Convert.ToByte(decryptCode)
        End If
      ElseIf ascCode >= 48 AndAlso ascCode <= 57 Then
        If decryptCode < 48 Then
          innerBuff(i) = Convert.ToByte(57 - (48 - decryptCode) + 1)
        Else
          innerBuff(i) = Convert.ToByte(decryptCode)
        End If
      Else
        ' Any other character becomes '!', and so do non-ASCII characters, which GetBytes turns
        ' into '?'. Such positions cannot be recovered by encoding again.
        innerBuff(i) = Convert.ToByte("!"c)
      End If
    Next
    Return ASCIIEncoding.ASCII.GetString(innerBuff)
  End Function

  Public Shared Function Encode(ByVal inputStr As String)
    If String.IsNullOrEmpty(inputStr) Then Return ""
    If inputStr.Length > 8 Then Return "!!!!!!!!"
    Dim btTestString As Byte() = ASCIIEncoding.ASCII.GetBytes(inputStr)
    Dim innerBuff(btTestString.Length - 1) As Byte
    For i As Integer = 0 To btTestString.Length - 1
      Dim ascCode As Int16 = Convert.ToInt16(btTestString(i))
      Dim secret As Integer = myKey(i)
      Dim encryptCode As Integer = ascCode + secret

      If ascCode >= 97 AndAlso ascCode <= 122 Then
        ' Mod 26 wraps values past 'z' back to 'a'. With a shift of 3, 'z' (122) gives 125,
        ' (125-97) Mod 26 = 2, and the result is 'c' (99); Decode turns that back into 'z'.
        innerBuff(i) = Convert.ToByte(((encryptCode - 97) Mod 26) + 97)
      ElseIf ascCode >= 65 AndAlso ascCode <= 90 Then
        innerBuff(i) = Convert.ToByte(((encryptCode - 65) Mod 26) + 65)
      ElseIf ascCode >= 48 AndAlso ascCode <= 57 Then
        ' Digits wrap Mod 10. With a shift of 3, '8' (56) gives 59, (59-48) Mod 10 = 1, and the
        ' result is '1'.
        innerBuff(i) = Convert.ToByte(((encryptCode - 48) Mod 10) + 48)
      Else
        innerBuff(i) = Convert.ToByte("!"c)
      End If

      If innerBuff(i) < 32 Or innerBuff(i) > 122 Then
        innerBuff(i) = Convert.ToByte("!"c)
      End If

    Next
    Return ASCIIEncoding.ASCII.GetString(innerBuff)
  End Function

  Public Shared Function IsValid(ByVal secureCode As String) As Boolean

    Dim valid As Boolean = False
    ' Requires at least one character, all of them ASCII letters or digits, which are the only
    ' characters the shift functions keep. A Nothing code makes Regex.IsMatch throw.
    If System.Text.RegularExpressions.Regex.IsMatch(secureCode, "^[a-zA-Z0-9]+$") Then
      valid = True
    Else
      valid = False
    End If

    Return valid
  End Function
End Class
