<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Travail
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
        Me.components = New System.ComponentModel.Container()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Reference = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.objet = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.AR_ref = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.AR_dat = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Reference, Me.objet, Me.AR_ref, Me.AR_dat, Me.ColumnHeader1})
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(12, 45)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(683, 272)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Reference
        '
        Me.Reference.Tag = "Reference"
        Me.Reference.Text = "Reference"
        Me.Reference.Width = 100
        '
        'objet
        '
        Me.objet.Tag = "Designation"
        Me.objet.Text = "Objet"
        Me.objet.Width = 300
        '
        'AR_ref
        '
        Me.AR_ref.Tag = "Statut"
        Me.AR_ref.Text = "AR Prefecture"
        Me.AR_ref.Width = 0
        '
        'AR_dat
        '
        Me.AR_dat.Text = "Reçu le "
        Me.AR_dat.Width = 82
        '
        'Timer1
        '
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Etat ...."
        Me.ColumnHeader1.Width = 151
        '
        'Travail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 329)
        Me.Controls.Add(Me.ListView1)
        Me.Name = "Travail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TALBETIA.ACTES    Traitement de l'ajout du Tampon sur les actes administrati" & _
            "fs transmis"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Reference As System.Windows.Forms.ColumnHeader
    Friend WithEvents objet As System.Windows.Forms.ColumnHeader
    Friend WithEvents AR_ref As System.Windows.Forms.ColumnHeader
    Friend WithEvents AR_dat As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
End Class
