<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
                ' Mono's NotifyIcon(container) does not join components. Left to its finalizer,
                ' the tray icon holds the process open after the exit.
                NotifyIcon1.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ConfeririEmail = New System.Windows.Forms.Timer(Me.components)
        Me.lblOperacao = New System.Windows.Forms.Label()
        Me.lblConexao = New System.Windows.Forms.Label()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.btnMini = New System.Windows.Forms.Button()
        Me.cbxMensagemErros = New System.Windows.Forms.CheckBox()
        Me.lblBuscar = New System.Windows.Forms.Label()
        Me.lblRasaoEmpresa = New System.Windows.Forms.Label()
        Me.lblusarBancoDados = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.email_leads
        Me.PictureBox1.Location = New System.Drawing.Point(22, 66)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(405, 371)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ConfeririEmail
        '
        Me.ConfeririEmail.Enabled = True
        Me.ConfeririEmail.Interval = 10000
        '
        'lblOperacao
        '
        Me.lblOperacao.AutoSize = True
        Me.lblOperacao.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOperacao.Location = New System.Drawing.Point(17, 30)
        Me.lblOperacao.Name = "lblOperacao"
        Me.lblOperacao.Size = New System.Drawing.Size(34, 29)
        Me.lblOperacao.TabIndex = 2
        Me.lblOperacao.Text = "..."
        '
        'lblConexao
        '
        Me.lblConexao.AutoSize = True
        Me.lblConexao.Location = New System.Drawing.Point(70, 42)
        Me.lblConexao.Name = "lblConexao"
        Me.lblConexao.Size = New System.Drawing.Size(77, 17)
        Me.lblConexao.TabIndex = 3
        Me.lblConexao.Text = "lblConexao"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.BalloonTipText = "TORDELIA Ativo."
        Me.NotifyIcon1.BalloonTipTitle = "O Programa esta monitorado."
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Automatico TORDELIA"
        Me.NotifyIcon1.Visible = True
        '
        'btnMini
        '
        Me.btnMini.Location = New System.Drawing.Point(340, 460)
        Me.btnMini.Name = "btnMini"
        Me.btnMini.Size = New System.Drawing.Size(87, 26)
        Me.btnMini.TabIndex = 4
        Me.btnMini.Text = "Minimizar"
        Me.btnMini.UseVisualStyleBackColor = True
        '
        'cbxMensagemErros
        '
        Me.cbxMensagemErros.AutoSize = True
        Me.cbxMensagemErros.Location = New System.Drawing.Point(22, 464)
        Me.cbxMensagemErros.Name = "cbxMensagemErros"
        Me.cbxMensagemErros.Size = New System.Drawing.Size(137, 21)
        Me.cbxMensagemErros.TabIndex = 5
        Me.cbxMensagemErros.Text = "Mensagem Erros"
        Me.cbxMensagemErros.UseVisualStyleBackColor = True
        '
        'lblBuscar
        '
        Me.lblBuscar.AutoSize = True
        Me.lblBuscar.Location = New System.Drawing.Point(191, 465)
        Me.lblBuscar.Name = "lblBuscar"
        Me.lblBuscar.Size = New System.Drawing.Size(52, 17)
        Me.lblBuscar.TabIndex = 6
        Me.lblBuscar.Text = "Buscar"
        '
        'lblRasaoEmpresa
        '
        Me.lblRasaoEmpresa.AutoSize = True
        Me.lblRasaoEmpresa.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRasaoEmpresa.Location = New System.Drawing.Point(11, 2)
        Me.lblRasaoEmpresa.Name = "lblRasaoEmpresa"
        Me.lblRasaoEmpresa.Size = New System.Drawing.Size(71, 17)
        Me.lblRasaoEmpresa.TabIndex = 7
        Me.lblRasaoEmpresa.Text = "Empresa"
        '
        'lblusarBancoDados
        '
        Me.lblusarBancoDados.AutoSize = True
        Me.lblusarBancoDados.Location = New System.Drawing.Point(19, 442)
        Me.lblusarBancoDados.Name = "lblusarBancoDados"
        Me.lblusarBancoDados.Size = New System.Drawing.Size(212, 17)
        Me.lblusarBancoDados.TabIndex = 1218
        Me.lblusarBancoDados.Text = "Usar Banco de Dados Dierentes"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Honeydew
        Me.ClientSize = New System.Drawing.Size(454, 493)
        Me.Controls.Add(Me.lblusarBancoDados)
        Me.Controls.Add(Me.lblRasaoEmpresa)
        Me.Controls.Add(Me.lblBuscar)
        Me.Controls.Add(Me.cbxMensagemErros)
        Me.Controls.Add(Me.btnMini)
        Me.Controls.Add(Me.lblConexao)
        Me.Controls.Add(Me.lblOperacao)
        Me.Controls.Add(Me.PictureBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "E-mail automatico"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents ConfeririEmail As Timer
    Friend WithEvents lblOperacao As Label
    Friend WithEvents lblConexao As Label
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents btnMini As Button
    Friend WithEvents cbxMensagemErros As CheckBox
    Friend WithEvents lblBuscar As Label
    Friend WithEvents lblRasaoEmpresa As Label
    Friend WithEvents lblusarBancoDados As Label
End Class
