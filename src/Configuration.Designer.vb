<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configuration
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelOrigine = New System.Windows.Forms.Label()
        Me.TextBoxOrigine = New System.Windows.Forms.TextBox()
        Me.LabelResultat = New System.Windows.Forms.Label()
        Me.TextBoxResultat = New System.Windows.Forms.TextBox()
        Me.LabelImpPDF = New System.Windows.Forms.Label()
        Me.TextBoxImpPDF = New System.Windows.Forms.TextBox()
        Me.LabelKey = New System.Windows.Forms.Label()
        Me.TextBoxKey = New System.Windows.Forms.TextBox()
        Me.ButtonEnregistrer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelOrigine
        '
        Me.LabelOrigine.AutoSize = True
        Me.LabelOrigine.Location = New System.Drawing.Point(12, 15)
        Me.LabelOrigine.Name = "LabelOrigine"
        Me.LabelOrigine.Text = "Dossier des actes d'origine"
        '
        'TextBoxOrigine
        '
        Me.TextBoxOrigine.Location = New System.Drawing.Point(180, 12)
        Me.TextBoxOrigine.Name = "TextBoxOrigine"
        Me.TextBoxOrigine.Size = New System.Drawing.Size(300, 20)
        Me.TextBoxOrigine.TabIndex = 0
        '
        'LabelResultat
        '
        Me.LabelResultat.AutoSize = True
        Me.LabelResultat.Location = New System.Drawing.Point(12, 45)
        Me.LabelResultat.Name = "LabelResultat"
        Me.LabelResultat.Text = "Dossier des actes tamponnés"
        '
        'TextBoxResultat
        '
        Me.TextBoxResultat.Location = New System.Drawing.Point(180, 42)
        Me.TextBoxResultat.Name = "TextBoxResultat"
        Me.TextBoxResultat.Size = New System.Drawing.Size(300, 20)
        Me.TextBoxResultat.TabIndex = 1
        '
        'LabelImpPDF
        '
        Me.LabelImpPDF.AutoSize = True
        Me.LabelImpPDF.Location = New System.Drawing.Point(12, 75)
        Me.LabelImpPDF.Name = "LabelImpPDF"
        Me.LabelImpPDF.Text = "Imprimante PDF"
        '
        'TextBoxImpPDF
        '
        Me.TextBoxImpPDF.Location = New System.Drawing.Point(180, 72)
        Me.TextBoxImpPDF.Name = "TextBoxImpPDF"
        Me.TextBoxImpPDF.Size = New System.Drawing.Size(300, 20)
        Me.TextBoxImpPDF.TabIndex = 2
        '
        'LabelKey
        '
        Me.LabelKey.AutoSize = True
        Me.LabelKey.Location = New System.Drawing.Point(12, 105)
        Me.LabelKey.Name = "LabelKey"
        Me.LabelKey.Text = "Clé de licence"
        '
        'TextBoxKey
        '
        Me.TextBoxKey.Location = New System.Drawing.Point(180, 102)
        Me.TextBoxKey.Name = "TextBoxKey"
        Me.TextBoxKey.Size = New System.Drawing.Size(300, 20)
        Me.TextBoxKey.TabIndex = 3
        '
        'ButtonEnregistrer
        '
        Me.ButtonEnregistrer.Location = New System.Drawing.Point(380, 135)
        Me.ButtonEnregistrer.Name = "ButtonEnregistrer"
        Me.ButtonEnregistrer.Size = New System.Drawing.Size(100, 25)
        Me.ButtonEnregistrer.TabIndex = 4
        Me.ButtonEnregistrer.Text = "Enregistrer"
        '
        'Configuration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(494, 172)
        Me.Controls.Add(Me.LabelOrigine)
        Me.Controls.Add(Me.TextBoxOrigine)
        Me.Controls.Add(Me.LabelResultat)
        Me.Controls.Add(Me.TextBoxResultat)
        Me.Controls.Add(Me.LabelImpPDF)
        Me.Controls.Add(Me.TextBoxImpPDF)
        Me.Controls.Add(Me.LabelKey)
        Me.Controls.Add(Me.TextBoxKey)
        Me.Controls.Add(Me.ButtonEnregistrer)
        Me.Name = "Configuration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TALBETIA.ACTES    Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelOrigine As System.Windows.Forms.Label
    Friend WithEvents TextBoxOrigine As System.Windows.Forms.TextBox
    Friend WithEvents LabelResultat As System.Windows.Forms.Label
    Friend WithEvents TextBoxResultat As System.Windows.Forms.TextBox
    Friend WithEvents LabelImpPDF As System.Windows.Forms.Label
    Friend WithEvents TextBoxImpPDF As System.Windows.Forms.TextBox
    Friend WithEvents LabelKey As System.Windows.Forms.Label
    Friend WithEvents TextBoxKey As System.Windows.Forms.TextBox
    Friend WithEvents ButtonEnregistrer As System.Windows.Forms.Button
End Class
