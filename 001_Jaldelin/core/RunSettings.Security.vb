Imports System.Security.Cryptography
Imports System.Xml

Partial Public NotInheritable Class RunSettings

#Region " Secrets "
    ''' <summary>
    ''' Secrets (such as an account's refresh token) are stored encrypted with a key derived from
    ''' the password and a per-user random nonce (setting "SecurityNonce"). Security level 0 uses no
    ''' password; level 1 needs the password (checked by Password) before the key is available.
    ''' The setting "SecurityVerifier" holds an HMAC of the key, never the key itself.
    ''' </summary>
    Private Shared ReadOnly m_cryptoLock As New Object
    ''' <summary>
    ''' 64 bytes: the first 32 for AES, the last 32 for the HMAC that checks each secret.
    ''' </summary>
    Private Shared m_key() As Byte = Nothing
    Private Const KeyIterations As Integer = 10000
    Private Const VerifierText As String = "Jaldelin security verifier"

    ''' <summary>0: no password; 1: password protected.</summary>
    Public Shared Property UserSecurityLevel() As Integer
        Get
            Return getInteger("SecurityLevel", 0)
        End Get
        Set(ByVal value As Integer)
            SetSettingValue("SecurityLevel", value)
        End Set
    End Property

    Public Shared ReadOnly Property SecurityNonceExists() As Boolean
        Get
            Return storedNonce() IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Makes the secrets key available. At level 0 this always succeeds (creating the nonce on
    ''' first use); at level 1 it returns False until Password has checked the password.
    ''' </summary>
    Public Shared Function InitialiseCrypto() As Boolean
        WriteLog("Entering RunSettings.InitialiseCrypto..")
        SyncLock m_cryptoLock
            If m_key IsNot Nothing Then Return True
            If UserSecurityLevel <> 0 Then
                WriteLog("The security password is needed.")
                Return False
            End If
            If Not SecurityNonceExists Then
                newSecurity("", 0)
                Return True
            End If
            Return Unlock("")
        End SyncLock
    End Function

    ''' <summary>
    ''' Checks the password against the stored verifier; when it matches the key becomes available.
    ''' </summary>
    Public Shared Function Unlock(ByVal password As String) As Boolean
        WriteLog("Entering RunSettings.Unlock..")
        SyncLock m_cryptoLock
            Dim nonce() As Byte = storedNonce()
            If nonce Is Nothing Then Return False
            Dim key() As Byte = deriveKey(password, nonce)
            Dim verifier As String = CStr(GetSettingValue("SecurityVerifier", ""))
            If String.IsNullOrEmpty(verifier) Then
                ' No verifier kept (a hand-edited file): this key is the one checked from now on.
                SetSettingValue("SecurityVerifier", verifierOf(key))
            ElseIf Not sameBytes(Text.Encoding.ASCII.GetBytes(verifier), Text.Encoding.ASCII.GetBytes(verifierOf(key))) Then
                WriteLog("The security password did not match.")
                Return False
            End If
            m_key = key
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Starts again with a new nonce for the password at that level. Secrets stored before can
    ''' no longer be opened.
    ''' </summary>
    Public Shared Sub ResetSecurity(ByVal password As String, ByVal level As Integer)
        WriteLog("Entering RunSettings.ResetSecurity..")
        SyncLock m_cryptoLock
            newSecurity(password, level)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Encrypts with the secrets key: AES, then an HMAC, as Base64 text.
    ''' </summary>
    Public Shared Function Encrypt(ByVal plain As String) As String
        If plain Is Nothing Then plain = ""
        Return encryptWith(currentKey(), plain)
    End Function

    ''' <summary>
    ''' The inverse of Encrypt; text made with another key (another password or a lost nonce)
    ''' throws ManagedException.
    ''' </summary>
    Public Shared Function Decrypt(ByVal cipher As String) As String
        If String.IsNullOrEmpty(cipher) Then Return ""
        Dim plain As String = decryptWith(currentKey(), cipher)
        If plain Is Nothing Then
            WriteLog(LogLevels.Error, "A stored secret could not be opened with the current security key.")
            Throw New ManagedException("Your stored account details cannot be opened with the current security key. Please sign in to the account again.")
        End If
        Return plain
    End Function

    Private Shared Function currentKey() As Byte()
        If Not InitialiseCrypto() Then
            Throw New ManagedException("Your security password has not been entered, so your stored account details cannot be opened.")
        End If
        Return m_key
    End Function

    Private Shared Sub newSecurity(ByVal password As String, ByVal level As Integer)
        Dim nonce() As Byte = newNonce()
        Dim key() As Byte = deriveKey(password, nonce)
        SyncLock m_lock
            storeSecurity(settingsDocument, nonce, key, level)
            saveSettings()
        End SyncLock
        m_key = key
    End Sub

    Private Shared Sub storeSecurity(ByVal doc As XmlDocument, ByVal nonce() As Byte, ByVal key() As Byte, ByVal level As Integer)
        writeValue(doc.DocumentElement, "SecurityNonce", Convert.ToBase64String(nonce))
        writeValue(doc.DocumentElement, "SecurityVerifier", verifierOf(key))
        writeValue(doc.DocumentElement, "SecurityLevel", valueText(level))
    End Sub

    Private Shared Function newNonce() As Byte()
        Dim nonce(15) As Byte
        Using rng As New RNGCryptoServiceProvider
            rng.GetBytes(nonce)
        End Using
        Return nonce
    End Function

    Private Shared Function storedNonce() As Byte()
        Try
            Dim nonce() As Byte = Convert.FromBase64String(CStr(GetSettingValue("SecurityNonce", "")))
            If nonce.Length >= 8 Then Return nonce
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Private Shared Function deriveKey(ByVal password As String, ByVal nonce() As Byte) As Byte()
        If password Is Nothing Then password = ""
        Using kdf As New Rfc2898DeriveBytes(password, nonce, KeyIterations)
            Return kdf.GetBytes(64)
        End Using
    End Function

    Private Shared Function verifierOf(ByVal key() As Byte) As String
        Using h As New HMACSHA256(key)
            Return Convert.ToBase64String(h.ComputeHash(Text.Encoding.UTF8.GetBytes(VerifierText)))
        End Using
    End Function

    Private Shared Function part(ByVal data() As Byte, ByVal offset As Integer, ByVal count As Integer) As Byte()
        Dim ret(count - 1) As Byte
        Buffer.BlockCopy(data, offset, ret, 0, count)
        Return ret
    End Function

    Private Shared Function sameBytes(ByVal a() As Byte, ByVal b() As Byte) As Boolean
        If a.Length <> b.Length Then Return False
        Dim diff As Integer = 0
        For i As Integer = 0 To a.Length - 1
            diff = diff Or (CInt(a(i)) Xor CInt(b(i)))
        Next
        Return diff = 0
    End Function

    ''' <summary>
    ''' Base64 of IV (16) + AES-CBC cipher text + HMAC-SHA256 (32) of the two.
    ''' </summary>
    Private Shared Function encryptWith(ByVal key() As Byte, ByVal plain As String) As String
        Dim data() As Byte = Text.Encoding.UTF8.GetBytes(plain)
        Using alg As Aes = Aes.Create()
            alg.Key = part(key, 0, 32)
            alg.GenerateIV()
            Dim ct() As Byte
            Using t As ICryptoTransform = alg.CreateEncryptor
                ct = t.TransformFinalBlock(data, 0, data.Length)
            End Using
            Dim body(alg.IV.Length + ct.Length - 1) As Byte
            Buffer.BlockCopy(alg.IV, 0, body, 0, alg.IV.Length)
            Buffer.BlockCopy(ct, 0, body, alg.IV.Length, ct.Length)
            Dim mac() As Byte
            Using h As New HMACSHA256(part(key, 32, 32))
                mac = h.ComputeHash(body)
            End Using
            Dim all(body.Length + mac.Length - 1) As Byte
            Buffer.BlockCopy(body, 0, all, 0, body.Length)
            Buffer.BlockCopy(mac, 0, all, body.Length, mac.Length)
            Return Convert.ToBase64String(all)
        End Using
    End Function

    ''' <summary>
    ''' The plain text, or Nothing when the text was not made with this key.
    ''' </summary>
    Private Shared Function decryptWith(ByVal key() As Byte, ByVal cipher As String) As String
        Try
            Dim all() As Byte = Convert.FromBase64String(cipher)
            If all.Length < 16 + 16 + 32 Then Return Nothing
            Dim body() As Byte = part(all, 0, all.Length - 32)
            Dim mac() As Byte = part(all, all.Length - 32, 32)
            Using h As New HMACSHA256(part(key, 32, 32))
                If Not sameBytes(mac, h.ComputeHash(body)) Then Return Nothing
            End Using
            Using alg As Aes = Aes.Create()
                alg.Key = part(key, 0, 32)
                alg.IV = part(body, 0, 16)
                Using t As ICryptoTransform = alg.CreateDecryptor
                    Return Text.Encoding.UTF8.GetString(t.TransformFinalBlock(body, 16, body.Length - 16))
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

End Class
