Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Rijndael encryption of the licence key (key.txt) and of the trial's "Installed" date, as Base64
''' text. Form1 passes the values below to Encrypt and Decrypt.
''' </summary>
Public Module modEncryption

  ''' <summary>
  ''' Encrypt and Decrypt need the same values: changing any one of them changes the derived key or
  ''' IV, so text stored earlier no longer decrypts to its original.
  ''' </summary>
  Public ReadOnly passPhrase As String = "Dwg Cat@logue Pa55phrase"
  Public ReadOnly saltValue As String = "bl0ck-library-s@lt"
  Public ReadOnly hashAlgorithm As String = "SHA1"
  Public ReadOnly passwordIterations As Integer = 2
  ' Exactly 16 characters: one 128-bit Rijndael block.
  Public ReadOnly initVector As String = "@1B2c3D4e5F6g7H8"
  ' In bits: 128, 192 or 256.
  Public ReadOnly keySize As Integer = 256

  ''' <summary>
  ''' PKCS7 padding fills the last 16-byte block, so 10 UTF-8 bytes give 16 cipher bytes (24 Base64
  ''' characters), and 16 bytes gain a whole padding block, giving 32 bytes (44 characters).
  ''' </summary>
  Public Function Encrypt(ByVal sPlainText As String, ByVal sPassPhrase As String, ByVal sSaltValue As String, _
                          ByVal sHashAlgorithm As String, ByVal iPasswordIterations As Integer, _
                          ByVal sInitVector As String, ByVal iKeySize As Integer) As String
    Dim bytPlain() As Byte = Encoding.UTF8.GetBytes(sPlainText)
    Using rijKey As RijndaelManaged = CreateRijndael(sPassPhrase, sSaltValue, sHashAlgorithm, iPasswordIterations, sInitVector, iKeySize)
      Using ctEncryptor As ICryptoTransform = rijKey.CreateEncryptor()
        Return Convert.ToBase64String(ctEncryptor.TransformFinalBlock(bytPlain, 0, bytPlain.Length))
      End Using
    End Using
  End Function

  ''' <summary>
  ''' Returns Nothing for text that is not Base64 or that does not decrypt with these values.
  ''' </summary>
  Public Function Decrypt(ByVal sCipherText As String, ByVal sPassPhrase As String, ByVal sSaltValue As String, _
                          ByVal sHashAlgorithm As String, ByVal iPasswordIterations As Integer, _
                          ByVal sInitVector As String, ByVal iKeySize As Integer) As String
    Try
      ' A Nothing argument raises ArgumentNullException, which neither Catch handles.
      Dim bytCipher() As Byte = Convert.FromBase64String(sCipherText)
      Using rijKey As RijndaelManaged = CreateRijndael(sPassPhrase, sSaltValue, sHashAlgorithm, iPasswordIterations, sInitVector, iKeySize)
        Using ctDecryptor As ICryptoTransform = rijKey.CreateDecryptor()
          ' Removing the padding throws CryptographicException when the byte count is not a
          ' multiple of 16 or, in most cases, when the key or IV differ from those used to
          ' encrypt.
          Return Encoding.UTF8.GetString(ctDecryptor.TransformFinalBlock(bytCipher, 0, bytCipher.Length))
        End Using
      End Using
    Catch ex As FormatException
      Return Nothing
    Catch ex As CryptographicException
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' PBKDF2 stretches the pass phrase into iKeySize \ 8 key bytes, using the ASCII salt (at least 8
  ''' bytes) and the named hash; 256 bits gives 32 bytes.
  ''' </summary>
  Private Function CreateRijndael(ByVal sPassPhrase As String, ByVal sSaltValue As String, ByVal sHashAlgorithm As String, _
                                  ByVal iPasswordIterations As Integer, ByVal sInitVector As String, _
                                  ByVal iKeySize As Integer) As RijndaelManaged
    Dim pdbPassword As New Rfc2898DeriveBytes(sPassPhrase, Encoding.ASCII.GetBytes(sSaltValue), iPasswordIterations, _
                                              New HashAlgorithmName(sHashAlgorithm))
    Dim rijKey As New RijndaelManaged
    rijKey.Mode = CipherMode.CBC
    ' Set before Key, since setting KeySize discards any key already assigned.
    rijKey.KeySize = iKeySize
    rijKey.Key = pdbPassword.GetBytes(iKeySize \ 8)
    ' The IV must be exactly one 16-byte block, so it takes 16 ASCII characters.
    rijKey.IV = Encoding.ASCII.GetBytes(sInitVector)
    Return rijKey
  End Function

End Module
