<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSvr_Fecha
  Inherits System.Windows.Forms.Form

  'Form reemplaza a Dispose para limpiar la lista de componentes.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Requerido por el Diseñador de Windows Forms
  Private components As System.ComponentModel.IContainer

  'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
  'Se puede modificar usando el Diseñador de Windows Forms.  
  'No lo modifique con el editor de código.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSvr_Fecha))
    Me.dtpFec = New System.Windows.Forms.DateTimePicker
    Me.PicLogo = New System.Windows.Forms.PictureBox
    CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'dtpFec
    '
    Me.dtpFec.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
    Me.dtpFec.Location = New System.Drawing.Point(79, 60)
    Me.dtpFec.Name = "dtpFec"
    Me.dtpFec.Size = New System.Drawing.Size(88, 20)
    Me.dtpFec.TabIndex = 64
    Me.dtpFec.Visible = False
    '
    'PicLogo
    '
    Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
    Me.PicLogo.Location = New System.Drawing.Point(12, 134)
    Me.PicLogo.Name = "PicLogo"
    Me.PicLogo.Size = New System.Drawing.Size(96, 32)
    Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.PicLogo.TabIndex = 65
    Me.PicLogo.TabStop = False
    '
    'frmSvr_Fecha
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(248, 178)
    Me.Controls.Add(Me.PicLogo)
    Me.Controls.Add(Me.dtpFec)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmSvr_Fecha"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Fecha de venta"
    CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents dtpFec As System.Windows.Forms.DateTimePicker
  Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
End Class
