' Stand-ins for the maker's two DLLs, which cannot be had here.
Namespace dllInstServSierra
    ' Installs the maker's Windows service: there is none to install on this machine.
    Public Class claInstServSierra
        Public Sub Instalar_ServicioSierra()
        End Sub
    End Class
End Namespace

Namespace dllActualizaBDPdv
    ' The maker's version authorisation: it cannot be checked here, so it always refuses
    ' (True means "not authorised").
    Public Class claActBDPdv
        Public Function AutVerPdv(ByVal strCnn As String) As Boolean
            Return True
        End Function
    End Class
End Namespace
