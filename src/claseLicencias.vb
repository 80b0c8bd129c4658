' The licence checks. The licence server and the maker's key scheme cannot be had here, so none
' of these classes ever grants what it cannot check: each one refuses.

''' <summary>Licence authorisation: it cannot check a licence here, so it always refuses, with no days left.</summary>
Public Class claseLicenciamiento
    Public ClaveLicencia As String
    Public NombreFiscal As String
    Public Codigo As String
    Public Sistema As String
    Public bolAutorizaLicencia As Boolean

    Public Sub Autoriza_Licencia()
        mintDias = 0
        bolAutorizaLicencia = False
    End Sub
End Class

''' <summary>Reads this machine's licence code (mLicPc) from its first network card's address.</summary>
Public Class claseLeerLicMacAdr
    Public Sub Leer_LicenciaMac()
        mLicPc = ""
        For Each nic As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            Dim strMac As String = nic.GetPhysicalAddress().ToString()
            If strMac.Length >= 6 AndAlso strMac <> StrDup(strMac.Length, "0") Then
                mLicPc = Right(strMac, 6)
                Exit For
            End If
        Next
    End Sub
End Class

''' <summary>Utility key document check: it cannot be validated here, so it always refuses
''' (mBolValUtiKeyDoc True) and writes that refusal to the error log.</summary>
Public Class claseValidaUtiKeyDoc
    Public Sub ValidarUtiKeyDoc()
        mBolValUtiKeyDoc = True
        Try
            My.Computer.FileSystem.WriteAllText(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_SvrPdv.log", Format(Now, "dd-MMM-yyyy  HH:mm:ss  ").ToUpper & "ERROR licencia no autorizada - ValidarUtiKeyDoc" & vbCrLf, True)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>Authorised version check: the authorisation cannot be checked here, so it always refuses.</summary>
Public Class claseVersionAutorizada
    Public Sub Validar_VersionAut()
        modAccesoAutorizado = "False"
    End Sub
End Class
