''' <summary>
''' Shows mdatFecVta in a date picker, and any change to the picker is written back to mdatFecVta
''' before the form closes.
''' </summary>
Public Class frmSvr_Fecha

  Private Sub frmSvr_Fecha_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    dtpFec.Value = mdatFecVta

  End Sub

  Private Sub dtpFec_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFec.ValueChanged
    mdatFecVta = dtpFec.Value
    Me.Close()
  End Sub
End Class
