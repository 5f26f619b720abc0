<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Info_Mittel_Wirkstoffe_Resistenzgruppen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgv_Data = New System.Windows.Forms.DataGridView()
        Me.btn_Focus = New System.Windows.Forms.Button()
        CType(Me.dgv_Data, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgv_Data
        '
        Me.dgv_Data.AllowUserToOrderColumns = True
        Me.dgv_Data.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgv_Data.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgv_Data.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Data.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.dgv_Data.Location = New System.Drawing.Point(0, 0)
        Me.dgv_Data.Name = "dgv_Data"
        Me.dgv_Data.Size = New System.Drawing.Size(1008, 261)
        Me.dgv_Data.TabIndex = 1006
        Me.dgv_Data.TabStop = False
        '
        'btn_Focus
        '
        Me.btn_Focus.Location = New System.Drawing.Point(12, 31)
        Me.btn_Focus.Name = "btn_Focus"
        Me.btn_Focus.Size = New System.Drawing.Size(75, 35)
        Me.btn_Focus.TabIndex = 1011
        Me.btn_Focus.TabStop = False
        Me.btn_Focus.Text = "Focus"
        Me.btn_Focus.UseVisualStyleBackColor = True
        '
        'frm_Info_Mittel_Wirkstoffe_Resistenzgruppen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(1008, 261)
        Me.Controls.Add(Me.dgv_Data)
        Me.Controls.Add(Me.btn_Focus)
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Info_Mittel_Wirkstoffe_Resistenzgruppen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.dgv_Data, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dgv_Data As DataGridView
    Friend WithEvents btn_Focus As Button
End Class
