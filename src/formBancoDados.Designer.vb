<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formBancoDados
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnSairSistema = New System.Windows.Forms.Button()
        Me.btnReiniciar = New System.Windows.Forms.Button()
        Me.lblInforme = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.btnGravar = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txbSenhaBancoDados = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txbUsuarioBancoDados = New System.Windows.Forms.TextBox()
        Me.txbNomeBancoDados = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txbLocalServidor = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnSairSistema
        '
        Me.btnSairSistema.BackColor = System.Drawing.Color.GreenYellow
        Me.btnSairSistema.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSairSistema.Location = New System.Drawing.Point(520, 321)
        Me.btnSairSistema.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSairSistema.Name = "btnSairSistema"
        Me.btnSairSistema.Size = New System.Drawing.Size(128, 28)
        Me.btnSairSistema.TabIndex = 31
        Me.btnSairSistema.Text = "Sair Sistema"
        Me.btnSairSistema.UseVisualStyleBackColor = False
        '
        'btnReiniciar
        '
        Me.btnReiniciar.BackColor = System.Drawing.Color.GreenYellow
        Me.btnReiniciar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReiniciar.Location = New System.Drawing.Point(520, 241)
        Me.btnReiniciar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnReiniciar.Name = "btnReiniciar"
        Me.btnReiniciar.Size = New System.Drawing.Size(128, 28)
        Me.btnReiniciar.TabIndex = 30
        Me.btnReiniciar.Text = "Reiniciar"
        Me.btnReiniciar.UseVisualStyleBackColor = False
        '
        'lblInforme
        '
        Me.lblInforme.AutoSize = True
        Me.lblInforme.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInforme.ForeColor = System.Drawing.Color.Red
        Me.lblInforme.Location = New System.Drawing.Point(25, 44)
        Me.lblInforme.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInforme.Name = "lblInforme"
        Me.lblInforme.Size = New System.Drawing.Size(83, 25)
        Me.lblInforme.TabIndex = 29
        Me.lblInforme.Text = "informe"
        Me.lblInforme.Visible = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.GreenYellow
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(520, 193)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(128, 28)
        Me.Button2.TabIndex = 28
        Me.Button2.Text = "Cancelar"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.GreenYellow
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(520, 283)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(128, 28)
        Me.Button3.TabIndex = 27
        Me.Button3.Text = "Sair"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'btnGravar
        '
        Me.btnGravar.BackColor = System.Drawing.Color.GreenYellow
        Me.btnGravar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGravar.Location = New System.Drawing.Point(520, 151)
        Me.btnGravar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGravar.Name = "btnGravar"
        Me.btnGravar.Size = New System.Drawing.Size(128, 28)
        Me.btnGravar.TabIndex = 26
        Me.btnGravar.Text = "Gravar"
        Me.btnGravar.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(25, 10)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(597, 29)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Configurações de acesso ao banco de dados SQL"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(26, 256)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(205, 20)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Senha do Banco de dados"
        '
        'txbSenhaBancoDados
        '
        Me.txbSenhaBancoDados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txbSenhaBancoDados.Location = New System.Drawing.Point(268, 247)
        Me.txbSenhaBancoDados.Margin = New System.Windows.Forms.Padding(4)
        Me.txbSenhaBancoDados.Name = "txbSenhaBancoDados"
        Me.txbSenhaBancoDados.Size = New System.Drawing.Size(203, 26)
        Me.txbSenhaBancoDados.TabIndex = 23
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(26, 207)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(220, 20)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Usuário do Banco de Dados"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(26, 159)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(206, 20)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Nome do Banco de Dados"
        '
        'txbUsuarioBancoDados
        '
        Me.txbUsuarioBancoDados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txbUsuarioBancoDados.Location = New System.Drawing.Point(268, 198)
        Me.txbUsuarioBancoDados.Margin = New System.Windows.Forms.Padding(4)
        Me.txbUsuarioBancoDados.Name = "txbUsuarioBancoDados"
        Me.txbUsuarioBancoDados.Size = New System.Drawing.Size(203, 26)
        Me.txbUsuarioBancoDados.TabIndex = 20
        '
        'txbNomeBancoDados
        '
        Me.txbNomeBancoDados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txbNomeBancoDados.Location = New System.Drawing.Point(268, 150)
        Me.txbNomeBancoDados.Margin = New System.Windows.Forms.Padding(4)
        Me.txbNomeBancoDados.Name = "txbNomeBancoDados"
        Me.txbNomeBancoDados.Size = New System.Drawing.Size(203, 26)
        Me.txbNomeBancoDados.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(26, 107)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 20)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Local do Servidor"
        '
        'txbLocalServidor
        '
        Me.txbLocalServidor.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txbLocalServidor.Location = New System.Drawing.Point(268, 103)
        Me.txbLocalServidor.Margin = New System.Windows.Forms.Padding(4)
        Me.txbLocalServidor.Name = "txbLocalServidor"
        Me.txbLocalServidor.Size = New System.Drawing.Size(203, 26)
        Me.txbLocalServidor.TabIndex = 17
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.GreenYellow
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(520, 102)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(128, 28)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "Testar"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'formBancoDados
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Honeydew
        Me.ClientSize = New System.Drawing.Size(675, 373)
        Me.Controls.Add(Me.btnSairSistema)
        Me.Controls.Add(Me.btnReiniciar)
        Me.Controls.Add(Me.lblInforme)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.btnGravar)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txbSenhaBancoDados)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txbUsuarioBancoDados)
        Me.Controls.Add(Me.txbNomeBancoDados)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txbLocalServidor)
        Me.Controls.Add(Me.Button1)
        Me.Name = "formBancoDados"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "formBancoDados"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnSairSistema As Button
    Friend WithEvents btnReiniciar As Button
    Friend WithEvents lblInforme As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents btnGravar As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txbSenhaBancoDados As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txbUsuarioBancoDados As TextBox
    Friend WithEvents txbNomeBancoDados As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txbLocalServidor As TextBox
    Friend WithEvents Button1 As Button
End Class
