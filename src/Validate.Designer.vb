Namespace Validate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Validate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Validate))
        Me.lblIdentCliente = New System.Windows.Forms.Label()
        Me.lblSenhaCliente = New System.Windows.Forms.Label()
        Me.btnValidarAgora = New System.Windows.Forms.Button()
        Me.btnValidarMaisTarde = New System.Windows.Forms.Button()
        Me.grpCliente = New System.Windows.Forms.GroupBox()
        Me.txtSenhaCliente = New System.Windows.Forms.TextBox()
        Me.txtIdentCliente = New System.Windows.Forms.TextBox()
        Me.picIdentCliente = New System.Windows.Forms.PictureBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.grpDivisoria = New System.Windows.Forms.GroupBox()
        Me.picInternet = New System.Windows.Forms.PictureBox()
        Me.lblNota = New System.Windows.Forms.Label()
        Me.grpProduto = New System.Windows.Forms.GroupBox()
        Me.txtDias = New System.Windows.Forms.TextBox()
        Me.lblDias = New System.Windows.Forms.Label()
        Me.txtVersao = New System.Windows.Forms.TextBox()
        Me.lblVersao = New System.Windows.Forms.Label()
        Me.txtProduto = New System.Windows.Forms.TextBox()
        Me.lblProduto = New System.Windows.Forms.Label()
        Me.lnkRegistrarManualmente = New System.Windows.Forms.LinkLabel()
        Me.grpCliente.SuspendLayout()
        CType(Me.picIdentCliente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDivisoria.SuspendLayout()
        CType(Me.picInternet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProduto.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblIdentCliente
        '
        Me.lblIdentCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIdentCliente.Location = New System.Drawing.Point(87, 30)
        Me.lblIdentCliente.Name = "lblIdentCliente"
        Me.lblIdentCliente.Size = New System.Drawing.Size(78, 13)
        Me.lblIdentCliente.TabIndex = 0
        Me.lblIdentCliente.Text = "CNPJ ou CPF:"
        Me.lblIdentCliente.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSenhaCliente
        '
        Me.lblSenhaCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSenhaCliente.Location = New System.Drawing.Point(87, 59)
        Me.lblSenhaCliente.Name = "lblSenhaCliente"
        Me.lblSenhaCliente.Size = New System.Drawing.Size(78, 13)
        Me.lblSenhaCliente.TabIndex = 2
        Me.lblSenhaCliente.Text = "Senha:"
        Me.lblSenhaCliente.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnValidarAgora
        '
        Me.btnValidarAgora.Location = New System.Drawing.Point(300, 233)
        Me.btnValidarAgora.Name = "btnValidarAgora"
        Me.btnValidarAgora.Size = New System.Drawing.Size(100, 29)
        Me.btnValidarAgora.TabIndex = 3
        Me.btnValidarAgora.Text = "Validar agora"
        Me.btnValidarAgora.UseVisualStyleBackColor = True
        '
        'btnValidarMaisTarde
        '
        Me.btnValidarMaisTarde.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnValidarMaisTarde.Location = New System.Drawing.Point(187, 233)
        Me.btnValidarMaisTarde.Name = "btnValidarMaisTarde"
        Me.btnValidarMaisTarde.Size = New System.Drawing.Size(105, 29)
        Me.btnValidarMaisTarde.TabIndex = 2
        Me.btnValidarMaisTarde.Text = "Validar mais tarde"
        Me.btnValidarMaisTarde.UseVisualStyleBackColor = True
        '
        'grpCliente
        '
        Me.grpCliente.Controls.Add(Me.txtSenhaCliente)
        Me.grpCliente.Controls.Add(Me.txtIdentCliente)
        Me.grpCliente.Controls.Add(Me.picIdentCliente)
        Me.grpCliente.Controls.Add(Me.lblIdentCliente)
        Me.grpCliente.Controls.Add(Me.lblSenhaCliente)
        Me.grpCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpCliente.Location = New System.Drawing.Point(16, 16)
        Me.grpCliente.Name = "grpCliente"
        Me.grpCliente.Size = New System.Drawing.Size(384, 96)
        Me.grpCliente.TabIndex = 0
        Me.grpCliente.TabStop = False
        Me.grpCliente.Text = "Identificação do cliente"
        '
        'txtSenhaCliente
        '
        Me.txtSenhaCliente.AcceptsReturn = True
        Me.txtSenhaCliente.Location = New System.Drawing.Point(166, 56)
        Me.txtSenhaCliente.MaxLength = 8
        Me.txtSenhaCliente.Name = "txtSenhaCliente"
        Me.txtSenhaCliente.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSenhaCliente.Size = New System.Drawing.Size(88, 20)
        Me.txtSenhaCliente.TabIndex = 3
        '
        'txtIdentCliente
        '
        Me.txtIdentCliente.AcceptsReturn = True
        Me.txtIdentCliente.Location = New System.Drawing.Point(166, 26)
        Me.txtIdentCliente.MaxLength = 18
        Me.txtIdentCliente.Name = "txtIdentCliente"
        Me.txtIdentCliente.Size = New System.Drawing.Size(135, 20)
        Me.txtIdentCliente.TabIndex = 1
        '
        'picIdentCliente
        '
        Me.picIdentCliente.Image = CType(resources.GetObject("picIdentCliente.Image"), System.Drawing.Image)
        Me.picIdentCliente.Location = New System.Drawing.Point(18, 27)
        Me.picIdentCliente.Name = "picIdentCliente"
        Me.picIdentCliente.Size = New System.Drawing.Size(48, 48)
        Me.picIdentCliente.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIdentCliente.TabIndex = 9
        Me.picIdentCliente.TabStop = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'grpDivisoria
        '
        Me.grpDivisoria.Controls.Add(Me.picInternet)
        Me.grpDivisoria.Controls.Add(Me.lblNota)
        Me.grpDivisoria.Location = New System.Drawing.Point(-2, 295)
        Me.grpDivisoria.Name = "grpDivisoria"
        Me.grpDivisoria.Size = New System.Drawing.Size(424, 86)
        Me.grpDivisoria.TabIndex = 5
        Me.grpDivisoria.TabStop = False
        '
        'picInternet
        '
        Me.picInternet.Image = CType(resources.GetObject("picInternet.Image"), System.Drawing.Image)
        Me.picInternet.Location = New System.Drawing.Point(36, 19)
        Me.picInternet.Name = "picInternet"
        Me.picInternet.Size = New System.Drawing.Size(48, 48)
        Me.picInternet.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picInternet.TabIndex = 8
        Me.picInternet.TabStop = False
        '
        'lblNota
        '
        Me.lblNota.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNota.Location = New System.Drawing.Point(105, 19)
        Me.lblNota.Name = "lblNota"
        Me.lblNota.Size = New System.Drawing.Size(289, 45)
        Me.lblNota.TabIndex = 0
        Me.lblNota.Text = "Nota: Para que a validação automática da chave de ativação funcione, é necessário" &
    " que este computador tenha acesso à internet."
        '
        'grpProduto
        '
        Me.grpProduto.Controls.Add(Me.txtDias)
        Me.grpProduto.Controls.Add(Me.lblDias)
        Me.grpProduto.Controls.Add(Me.txtVersao)
        Me.grpProduto.Controls.Add(Me.lblVersao)
        Me.grpProduto.Controls.Add(Me.txtProduto)
        Me.grpProduto.Controls.Add(Me.lblProduto)
        Me.grpProduto.Location = New System.Drawing.Point(16, 122)
        Me.grpProduto.Name = "grpProduto"
        Me.grpProduto.Size = New System.Drawing.Size(384, 100)
        Me.grpProduto.TabIndex = 1
        Me.grpProduto.TabStop = False
        Me.grpProduto.Text = "Informações do produto"
        '
        'txtDias
        '
        Me.txtDias.AcceptsReturn = True
        Me.txtDias.Location = New System.Drawing.Point(166, 72)
        Me.txtDias.MaxLength = 18
        Me.txtDias.Name = "txtDias"
        Me.txtDias.ReadOnly = True
        Me.txtDias.Size = New System.Drawing.Size(42, 20)
        Me.txtDias.TabIndex = 5
        '
        'lblDias
        '
        Me.lblDias.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDias.Location = New System.Drawing.Point(80, 76)
        Me.lblDias.Name = "lblDias"
        Me.lblDias.Size = New System.Drawing.Size(84, 13)
        Me.lblDias.TabIndex = 4
        Me.lblDias.Text = "Dias restantes:"
        Me.lblDias.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtVersao
        '
        Me.txtVersao.AcceptsReturn = True
        Me.txtVersao.Location = New System.Drawing.Point(166, 48)
        Me.txtVersao.MaxLength = 18
        Me.txtVersao.Name = "txtVersao"
        Me.txtVersao.ReadOnly = True
        Me.txtVersao.Size = New System.Drawing.Size(74, 20)
        Me.txtVersao.TabIndex = 3
        '
        'lblVersao
        '
        Me.lblVersao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersao.Location = New System.Drawing.Point(80, 52)
        Me.lblVersao.Name = "lblVersao"
        Me.lblVersao.Size = New System.Drawing.Size(84, 13)
        Me.lblVersao.TabIndex = 2
        Me.lblVersao.Text = "Versão:"
        Me.lblVersao.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtProduto
        '
        Me.txtProduto.AcceptsReturn = True
        Me.txtProduto.Location = New System.Drawing.Point(166, 24)
        Me.txtProduto.MaxLength = 18
        Me.txtProduto.Name = "txtProduto"
        Me.txtProduto.ReadOnly = True
        Me.txtProduto.Size = New System.Drawing.Size(135, 20)
        Me.txtProduto.TabIndex = 1
        '
        'lblProduto
        '
        Me.lblProduto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProduto.Location = New System.Drawing.Point(80, 28)
        Me.lblProduto.Name = "lblProduto"
        Me.lblProduto.Size = New System.Drawing.Size(84, 13)
        Me.lblProduto.TabIndex = 0
        Me.lblProduto.Text = "Produto:"
        Me.lblProduto.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lnkRegistrarManualmente
        '
        Me.lnkRegistrarManualmente.AutoSize = True
        Me.lnkRegistrarManualmente.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkRegistrarManualmente.Location = New System.Drawing.Point(221, 280)
        Me.lnkRegistrarManualmente.Name = "lnkRegistrarManualmente"
        Me.lnkRegistrarManualmente.Size = New System.Drawing.Size(179, 12)
        Me.lnkRegistrarManualmente.TabIndex = 4
        Me.lnkRegistrarManualmente.TabStop = True
        Me.lnkRegistrarManualmente.Text = "Registrar chave de ativação manualmente"
        '
        'Validate
        '
        Me.AcceptButton = Me.btnValidarAgora
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnValidarMaisTarde
        Me.ClientSize = New System.Drawing.Size(416, 376)
        Me.Controls.Add(Me.lnkRegistrarManualmente)
        Me.Controls.Add(Me.grpProduto)
        Me.Controls.Add(Me.grpCliente)
        Me.Controls.Add(Me.btnValidarMaisTarde)
        Me.Controls.Add(Me.btnValidarAgora)
        Me.Controls.Add(Me.grpDivisoria)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Validate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GalsaVia - Validação do produto"
        Me.grpCliente.ResumeLayout(False)
        Me.grpCliente.PerformLayout()
        CType(Me.picIdentCliente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDivisoria.ResumeLayout(False)
        Me.grpDivisoria.PerformLayout()
        CType(Me.picInternet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProduto.ResumeLayout(False)
        Me.grpProduto.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblIdentCliente As System.Windows.Forms.Label
    Friend WithEvents lblSenhaCliente As System.Windows.Forms.Label
    Friend WithEvents btnValidarAgora As System.Windows.Forms.Button
    Friend WithEvents btnValidarMaisTarde As System.Windows.Forms.Button
    Friend WithEvents grpCliente As System.Windows.Forms.GroupBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents grpDivisoria As System.Windows.Forms.GroupBox
    Friend WithEvents picIdentCliente As System.Windows.Forms.PictureBox
    Friend WithEvents txtIdentCliente As System.Windows.Forms.TextBox
    Friend WithEvents grpProduto As System.Windows.Forms.GroupBox
    Friend WithEvents txtSenhaCliente As System.Windows.Forms.TextBox
    Friend WithEvents txtProduto As System.Windows.Forms.TextBox
    Friend WithEvents lblProduto As System.Windows.Forms.Label
    Friend WithEvents txtDias As System.Windows.Forms.TextBox
    Friend WithEvents lblDias As System.Windows.Forms.Label
    Friend WithEvents txtVersao As System.Windows.Forms.TextBox
    Friend WithEvents lblVersao As System.Windows.Forms.Label
    Friend WithEvents picInternet As System.Windows.Forms.PictureBox
    Friend WithEvents lblNota As System.Windows.Forms.Label
    Friend WithEvents lnkRegistrarManualmente As System.Windows.Forms.LinkLabel
End Class
End Namespace
