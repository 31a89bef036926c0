<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTelaFuncao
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
        Me.components = New System.ComponentModel.Container()
        Me.txtTela = New System.Windows.Forms.TextBox()
        Me.Tempotela = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'txtTela
        '
        Me.txtTela.Location = New System.Drawing.Point(12, 12)
        Me.txtTela.Multiline = True
        Me.txtTela.Name = "txtTela"
        Me.txtTela.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTela.Size = New System.Drawing.Size(784, 577)
        Me.txtTela.TabIndex = 0
        '
        'Tempotela
        '
        Me.Tempotela.Enabled = True
        Me.Tempotela.Interval = 1000
        '
        'FormTelaFuncao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(808, 601)
        Me.Controls.Add(Me.txtTela)
        Me.Name = "FormTelaFuncao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormTelaFuncao"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtTela As TextBox
    Friend WithEvents Tempotela As Timer
End Class
