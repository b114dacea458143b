Partial Class Form_eleves_suivants
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lbl_eleves_suivants = New System.Windows.Forms.Label()
        Me.lbl_se_prepare = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbl_eleves_suivants
        '
        Me.lbl_eleves_suivants.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_eleves_suivants.Location = New System.Drawing.Point(12, 41)
        Me.lbl_eleves_suivants.Name = "lbl_eleves_suivants"
        Me.lbl_eleves_suivants.Size = New System.Drawing.Size(582, 278)
        Me.lbl_eleves_suivants.TabIndex = 1
        Me.lbl_eleves_suivants.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_se_prepare
        '
        Me.lbl_se_prepare.AutoSize = True
        Me.lbl_se_prepare.Location = New System.Drawing.Point(12, 9)
        Me.lbl_se_prepare.Name = "lbl_se_prepare"
        Me.lbl_se_prepare.Size = New System.Drawing.Size(10, 13)
        Me.lbl_se_prepare.TabIndex = 2
        Me.lbl_se_prepare.Text = "."
        '
        'Form_eleves_suivants
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(606, 328)
        Me.Controls.Add(Me.lbl_se_prepare)
        Me.Controls.Add(Me.lbl_eleves_suivants)
        Me.MinimizeBox = False
        Me.Name = "Form_eleves_suivants"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_eleves_suivants As System.Windows.Forms.Label
    Friend WithEvents lbl_se_prepare As System.Windows.Forms.Label
End Class
