<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Info_Mittel_Resistenzgruppen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        dgv_Data = New DataGridView()
        btn_Focus = New Button()
        CType(dgv_Data, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' dgv_Data
        ' 
        dgv_Data.AllowUserToOrderColumns = True
        dgv_Data.BackgroundColor = SystemColors.Window
        dgv_Data.BorderStyle = BorderStyle.Fixed3D
        dgv_Data.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgv_Data.Dock = DockStyle.Fill
        dgv_Data.EditMode = DataGridViewEditMode.EditOnKeystroke
        dgv_Data.Location = New Point(0, 0)
        dgv_Data.Name = "dgv_Data"
        dgv_Data.Size = New Size(584, 261)
        dgv_Data.TabIndex = 1006
        dgv_Data.TabStop = False
        ' 
        ' btn_Focus
        ' 
        btn_Focus.Location = New Point(12, 31)
        btn_Focus.Name = "btn_Focus"
        btn_Focus.Size = New Size(75, 35)
        btn_Focus.TabIndex = 1011
        btn_Focus.TabStop = False
        btn_Focus.Text = "Focus"
        btn_Focus.UseVisualStyleBackColor = True
        ' 
        ' frm_Info_Mittel_Resistenzgruppen
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.WhiteSmoke
        ClientSize = New Size(584, 261)
        Controls.Add(dgv_Data)
        Controls.Add(btn_Focus)
        Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        KeyPreview = True
        Name = "frm_Info_Mittel_Resistenzgruppen"
        StartPosition = FormStartPosition.CenterParent
        CType(dgv_Data, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents dgv_Data As DataGridView
    Friend WithEvents btn_Focus As Button
End Class
