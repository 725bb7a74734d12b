<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_Principal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_Principal))
        Me.B_Update = New System.Windows.Forms.Button
        Me.TXT_STATUS = New System.Windows.Forms.TextBox
        Me.B_ESTRUCTURA = New System.Windows.Forms.Button
        Me.B_SORTIR = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.TXT_INI = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'B_Update
        '
        Me.B_Update.Enabled = False
        Me.B_Update.Location = New System.Drawing.Point(609, 85)
        Me.B_Update.Name = "B_Update"
        Me.B_Update.Size = New System.Drawing.Size(114, 51)
        Me.B_Update.TabIndex = 0
        Me.B_Update.Text = "Actualitzar Arxius (Clients)"
        Me.B_Update.UseVisualStyleBackColor = True
        Me.B_Update.Visible = False
        '
        'TXT_STATUS
        '
        Me.TXT_STATUS.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_STATUS.ForeColor = System.Drawing.Color.Red
        Me.TXT_STATUS.Location = New System.Drawing.Point(12, 47)
        Me.TXT_STATUS.Multiline = True
        Me.TXT_STATUS.Name = "TXT_STATUS"
        Me.TXT_STATUS.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_STATUS.Size = New System.Drawing.Size(566, 165)
        Me.TXT_STATUS.TabIndex = 1
        '
        'B_ESTRUCTURA
        '
        Me.B_ESTRUCTURA.Location = New System.Drawing.Point(609, 13)
        Me.B_ESTRUCTURA.Name = "B_ESTRUCTURA"
        Me.B_ESTRUCTURA.Size = New System.Drawing.Size(114, 51)
        Me.B_ESTRUCTURA.TabIndex = 2
        Me.B_ESTRUCTURA.Text = "Actualitzar versió (Servidor)"
        Me.B_ESTRUCTURA.UseVisualStyleBackColor = True
        '
        'B_SORTIR
        '
        Me.B_SORTIR.Location = New System.Drawing.Point(609, 161)
        Me.B_SORTIR.Name = "B_SORTIR"
        Me.B_SORTIR.Size = New System.Drawing.Size(114, 51)
        Me.B_SORTIR.TabIndex = 3
        Me.B_SORTIR.Text = "Sortir"
        Me.B_SORTIR.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Ruta INI BBDD"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_INI
        '
        Me.TXT_INI.Location = New System.Drawing.Point(103, 13)
        Me.TXT_INI.Name = "TXT_INI"
        Me.TXT_INI.Size = New System.Drawing.Size(475, 20)
        Me.TXT_INI.TabIndex = 10
        Me.TXT_INI.Text = "d:\welnoria_pijkw\pijkw.ini"
        '
        'F_Principal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(746, 238)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TXT_INI)
        Me.Controls.Add(Me.B_SORTIR)
        Me.Controls.Add(Me.B_ESTRUCTURA)
        Me.Controls.Add(Me.TXT_STATUS)
        Me.Controls.Add(Me.B_Update)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "F_Principal"
        Me.Text = "PiJkW.net Updater 1.02"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents B_Update As System.Windows.Forms.Button
    Friend WithEvents TXT_STATUS As System.Windows.Forms.TextBox
    Friend WithEvents B_ESTRUCTURA As System.Windows.Forms.Button
    Friend WithEvents B_SORTIR As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TXT_INI As System.Windows.Forms.TextBox

End Class
