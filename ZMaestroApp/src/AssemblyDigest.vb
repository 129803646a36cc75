Imports System.Security.Cryptography

''' <summary>
''' The licence check. A copy is licensed (Pro) only when this machine holds an activation that the
''' licence server signed (ActivationResult.SignedMsg, stored by ActivateForm) and that verifies,
''' against the maker's public key, as the signature of this machine's ComputerInfo. Without it the
''' program runs as Lite: three tracks and the WAV codec.
''' </summary>
Public Module AssemblyDigest

    Public Enum DigestTypeEnum
        ''' <summary>Beta</summary>
        Zero
        ''' <summary>Lite</summary>
        One
        ''' <summary>Pro</summary>
        Two
    End Enum

    ''' <summary>
    ''' The maker's RSA public key (RSAKeyValue XML). No key ships with the program, so no activation
    ''' verifies.
    ''' </summary>
    Private Const MakerPublicKey As String = ""

    Private _matches As Boolean?

    ''' <summary>
    ''' The signed activation of this machine; it is written once for all users of the machine.
    ''' </summary>
    Private ReadOnly Property ActivationFile() As String
        Get
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Z-Maestro", "Activation.dat")
        End Get
    End Property

    ''' <summary>
    ''' What identifies this machine to the licence server; the server signs it.
    ''' </summary>
    Friend Function ComputerInfo() As Byte()
        Return Text.Encoding.UTF8.GetBytes(Environment.MachineName & "|" & Environment.ProcessorCount.ToString())
    End Function

    ''' <summary>
    ''' True when the stored activation is the maker's signature of this machine. Checked once, and
    ''' again after StoreActivation.
    ''' </summary>
    Public Function DigestMatches() As Boolean
        If Not _matches.HasValue Then _matches = VerifyActivation()
        Return _matches.Value
    End Function

    Private Function VerifyActivation() As Boolean
        If MakerPublicKey = "" OrElse Not IO.File.Exists(ActivationFile) Then Return False
        Try
            Using rsa As New RSACryptoServiceProvider()
                rsa.FromXmlString(MakerPublicKey)
                Return rsa.VerifyData(ComputerInfo(), "SHA1", IO.File.ReadAllBytes(ActivationFile))
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function DigestType() As DigestTypeEnum
        Return If(DigestMatches(), DigestTypeEnum.Two, DigestTypeEnum.One)
    End Function

    ''' <summary>
    ''' Keeps the signed activation the licence server sent for this machine.
    ''' </summary>
    Friend Sub StoreActivation(ByVal signedMsg As Byte())
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ActivationFile))
        IO.File.WriteAllBytes(ActivationFile, signedMsg)
        _matches = Nothing
    End Sub

    Public Sub OpenActivationForm()
        Using f As New ActivateForm
            f.ShowDialog()
        End Using
    End Sub

End Module
