Namespace LANBETEC.Guestbook.Utilities.Crypt

    ''' <summary>
    ''' Encrypts the company passwords that the new database stores.
    ''' </summary>
    Public Class Crypto

        Private Shared ReadOnly Salt As Byte() = {71, 117, 101, 115, 116, 98, 111, 111, 107}

        ''' <summary>
        ''' AES of the text's Latin-1 bytes, as Base64: a password of up to 16 characters gives at
        ''' most 44 characters.
        ''' </summary>
        Public Shared Function Encrypt(ByVal text As String) As String
            Using keys As New System.Security.Cryptography.Rfc2898DeriveBytes("Guestbook", Salt, 1000),
                  aes As System.Security.Cryptography.Aes = System.Security.Cryptography.Aes.Create()
                aes.Key = keys.GetBytes(32)
                aes.IV = keys.GetBytes(16)
                Dim plain As Byte() = System.Text.Encoding.GetEncoding(28591).GetBytes(text)
                Using encryptor As System.Security.Cryptography.ICryptoTransform = aes.CreateEncryptor()
                    Return Convert.ToBase64String(encryptor.TransformFinalBlock(plain, 0, plain.Length))
                End Using
            End Using
        End Function

    End Class

End Namespace

Namespace LANBETEC.Guestbook.Utilities

    ''' <summary>
    ''' Writes INI files in managed code.
    ''' </summary>
    Public Class Ini

        ''' <summary>
        ''' Sets key=value under [section]: the key's line is replaced where it stands, or added at
        ''' the end of the section, and the section is added at the end of the file where missing.
        ''' Every other line stays.
        ''' </summary>
        Public Shared Sub WriteIni(ByVal path As String, ByVal section As String, ByVal key As String, ByVal value As String)
            Dim lines As New List(Of String)
            If IO.File.Exists(path) Then lines.AddRange(IO.File.ReadAllLines(path))
            Dim newLine As String = key & "=" & value
            Dim inSection As Boolean = False
            Dim sectionEnd As Integer = -1
            For i As Integer = 0 To lines.Count - 1
                Dim line As String = lines(i).Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso line.Contains("=") AndAlso String.Equals(line.Substring(0, line.IndexOf("=")).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    lines(i) = newLine
                    IO.File.WriteAllLines(path, lines.ToArray())
                    Return
                End If
                If inSection AndAlso line <> "" Then sectionEnd = i
            Next
            If sectionEnd < 0 Then
                lines.Add("[" & section & "]")
                lines.Add(newLine)
            Else
                lines.Insert(sectionEnd + 1, newLine)
            End If
            IO.File.WriteAllLines(path, lines.ToArray())
        End Sub

    End Class

End Namespace
