''' <summary>
''' Password store for the slots 0 to 4. Each slot keeps a SHA-256 hash, never the password, in one
''' plain file under the user's application data, read on each call.
''' </summary>
Class clsHash

    Private Const SlotCount As Integer = 5

#Region "Public function"

    ''' <summary>
    ''' True where something is stored, an empty password included.
    ''' </summary>
    Public Shared Function PasswordAvailable(slot As Integer) As Boolean
        Return ReadHashes()(slot) <> ""
    End Function

    ''' <summary>
    ''' A slot with nothing stored counts as the empty password.
    ''' </summary>
    Public Shared Function ValidatePassword(slot As Integer, password As String) As Boolean
        Dim hash As String = ReadHashes()(slot)
        Return If(hash = "", password = "", hash = GetHash(password))
    End Function

    Public Shared Sub SavePassword(slot As Integer, password As String)
        Call WriteHash(slot, GetHash(password))
    End Sub

    Public Shared Sub DeletePassword(slot As Integer)
        Call WriteHash(slot, "")
    End Sub

#End Region

#Region "Private function"

    Private Shared Function GetFilePath() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "PWUA", "passwords.txt")
    End Function

    ''' <summary>
    ''' One line per slot; an empty line is a slot with nothing stored.
    ''' </summary>
    Private Shared Function ReadHashes() As String()
        Dim lines As String() = {}
        If File.Exists(GetFilePath()) Then
            lines = File.ReadAllLines(GetFilePath())
        End If
        Dim hashes(SlotCount - 1) As String
        For i = 0 To SlotCount - 1
            hashes(i) = If(i < lines.Length, lines(i), "")
        Next
        Return hashes
    End Function

    Private Shared Sub WriteHash(slot As Integer, hash As String)
        Dim hashes As String() = ReadHashes()
        hashes(slot) = hash
        Call Directory.CreateDirectory(Path.GetDirectoryName(GetFilePath()))
        Call File.WriteAllLines(GetFilePath(), hashes)
    End Sub

    Private Shared Function GetHash(password As String) As String
        Using sha As SHA256 = SHA256.Create()
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(password))).Replace("-", "")
        End Using
    End Function

#End Region

End Class
