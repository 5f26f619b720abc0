<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Info_Mittel_Alternativen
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
        dgv_Data = New DataGridView()
        btn_Focus = New Button()
        CType(dgv_Data, ComponentModel.ISupportInitialize).BeginInit()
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
        dgv_Data.Size = New Size(1264, 761)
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
        ' frm_Info_Mittel_Alternativen
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.WhiteSmoke
        ClientSize = New Size(1264, 761)
        Controls.Add(dgv_Data)
        Controls.Add(btn_Focus)
        Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        KeyPreview = True
        Name = "frm_Info_Mittel_Alternativen"
        StartPosition = FormStartPosition.CenterParent
        CType(dgv_Data, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Friend WithEvents dgv_Data As DataGridView
    Friend WithEvents btn_Focus As Button

End Class
