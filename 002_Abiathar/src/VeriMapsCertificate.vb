Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' The certificate that VeriMaps signatures are made with (AbiatharCoreConfig.VeriMapsCertPath, a .pfx with its private
''' key). A signature file holds the signer's certificate and the RSA signature of the level files' SHA-256 digest, a
''' line each, in Base64.
''' </summary>
Public Class VeriMapsCertificate
    Public Path As String

    Public Enum Verdict
        None
        Good
        SelfSigned
        Bad
    End Enum

    ''' <summary>
    ''' Signs the files, in the order given, into the signature file
    ''' </summary>
    Public Sub Sign(ByVal Files As IEnumerable(Of String), ByVal SignatureFile As String)
        Using Signer As New X509Certificate2(Path, "", X509KeyStorageFlags.Exportable)
            Dim Signature As Byte() = Signer.GetRSAPrivateKey().SignData(Files.SelectMany(AddressOf IO.File.ReadAllBytes).ToArray(), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
            IO.File.WriteAllLines(SignatureFile, {Convert.ToBase64String(Signer.RawData), Convert.ToBase64String(Signature)})
        End Using
    End Sub

    ''' <summary>
    ''' Checks the files against the signature file: None without one, Bad when they don't match it or its signer is
    ''' neither trusted nor self-signed; Signer is the signer's name
    ''' </summary>
    Public Shared Function Check(ByVal Files As IEnumerable(Of String), ByVal SignatureFile As String, ByRef Signer As String) As Verdict
        If Not IO.File.Exists(SignatureFile) Then Return Verdict.None
        Try
            Dim Lines As String() = IO.File.ReadAllLines(SignatureFile)
            Using Certificate As New X509Certificate2(Convert.FromBase64String(Lines(0)))
                Signer = Certificate.GetNameInfo(X509NameType.SimpleName, False)
                If Not Certificate.GetRSAPublicKey().VerifyData(Files.SelectMany(AddressOf IO.File.ReadAllBytes).ToArray(), Convert.FromBase64String(Lines(1)), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1) Then Return Verdict.Bad
                Using Chain As New X509Chain
                    Chain.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck
                    If Chain.Build(Certificate) Then Return Verdict.Good
                End Using
                Return If(Certificate.Subject = Certificate.Issuer, Verdict.SelfSigned, Verdict.Bad)
            End Using
        Catch Ex As Exception When TypeOf Ex Is FormatException Or TypeOf Ex Is CryptographicException Or TypeOf Ex Is IndexOutOfRangeException
            Return Verdict.Bad
        End Try
    End Function
End Class
