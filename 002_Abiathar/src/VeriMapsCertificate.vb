''' <summary>
''' The certificate that VeriMaps signatures are made with (AbiatharCoreConfig.VeriMapsCertPath)
''' </summary>
Public Class VeriMapsCertificate
    Public Path As String
End Class
