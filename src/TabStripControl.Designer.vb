Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabStripControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolStripRight = New System.Windows.Forms.ToolStrip
        Me.tsbtnBeg = New System.Windows.Forms.ToolStripButton
        Me.tsbtnBack = New System.Windows.Forms.ToolStripButton
        Me.tsbtnForward = New System.Windows.Forms.ToolStripButton
        Me.tsbtnEnd = New System.Windows.Forms.ToolStripButton
        Me.Tabs = New BizControls.TabToolStrip
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStripRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.ColumnCount = 2
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.ToolStripRight, 1, 0)
        Me.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelMain.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 1
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(729, 34)
        Me.TableLayoutPanelMain.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Tabs)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(629, 34)
        Me.Panel1.TabIndex = 5
        '
        'ToolStripRight
        '
        Me.ToolStripRight.CanOverflow = False
        Me.ToolStripRight.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStripRight.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripRight.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbtnBeg, Me.tsbtnBack, Me.tsbtnForward, Me.tsbtnEnd})
        Me.ToolStripRight.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripRight.Location = New System.Drawing.Point(629, 0)
        Me.ToolStripRight.Name = "ToolStripRight"
        Me.ToolStripRight.Padding = New System.Windows.Forms.Padding(6, 3, 6, 0)
        Me.ToolStripRight.Size = New System.Drawing.Size(90, 34)
        Me.ToolStripRight.TabIndex = 7
        Me.ToolStripRight.TabStop = True
        Me.ToolStripRight.Text = "ToolStrip2"
        '
        'tsbtnBeg
        '
        Me.tsbtnBeg.AutoSize = False
        Me.tsbtnBeg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnBeg.Image = Global.BizControls.My.Resources.Resources.scroll_first_dbl_16
        Me.tsbtnBeg.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbtnBeg.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnBeg.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.tsbtnBeg.Name = "tsbtnBeg"
        Me.tsbtnBeg.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.tsbtnBeg.Size = New System.Drawing.Size(19, 19)
        Me.tsbtnBeg.Text = "Scroll To Beginning"
        '
        'tsbtnBack
        '
        Me.tsbtnBack.AutoSize = False
        Me.tsbtnBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnBack.Image = Global.BizControls.My.Resources.Resources.scroll_previous_dbl_16
        Me.tsbtnBack.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbtnBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnBack.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.tsbtnBack.Name = "tsbtnBack"
        Me.tsbtnBack.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.tsbtnBack.Size = New System.Drawing.Size(19, 19)
        Me.tsbtnBack.Text = "Scroll Backwards"
        '
        'tsbtnForward
        '
        Me.tsbtnForward.AutoSize = False
        Me.tsbtnForward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnForward.Image = Global.BizControls.My.Resources.Resources.scroll_next_dbl_16
        Me.tsbtnForward.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbtnForward.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnForward.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.tsbtnForward.Name = "tsbtnForward"
        Me.tsbtnForward.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.tsbtnForward.Size = New System.Drawing.Size(19, 19)
        Me.tsbtnForward.Text = "Scroll Forward"
        '
        'tsbtnEnd
        '
        Me.tsbtnEnd.AutoSize = False
        Me.tsbtnEnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnEnd.Image = Global.BizControls.My.Resources.Resources.scroll_last_dbl_16
        Me.tsbtnEnd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbtnEnd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnEnd.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.tsbtnEnd.Name = "tsbtnEnd"
        Me.tsbtnEnd.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.tsbtnEnd.Size = New System.Drawing.Size(19, 19)
        Me.tsbtnEnd.Text = "Scroll To End"
        '
        'Tabs
        '
        Me.Tabs.ActiveIndex = 0
        Me.Tabs.AllowTabClose = True
        Me.Tabs.AllowTabRename = True
        Me.Tabs.AllowTabReorder = True
        Me.Tabs.AutoActivateTabs = True
        Me.Tabs.BackColorBottom = System.Drawing.Color.GhostWhite
        Me.Tabs.BackColorTop = System.Drawing.Color.Gainsboro
        Me.Tabs.CanOverflow = False
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.None
        Me.Tabs.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Tabs.Location = New System.Drawing.Point(0, 0)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.Size = New System.Drawing.Size(34, 25)
        Me.Tabs.TabIndex = 3
        Me.Tabs.TabsOverlap = True
        Me.Tabs.Text = "Tabs"
        '
        'TabStripControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanelMain)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "TabStripControl"
        Me.Size = New System.Drawing.Size(729, 34)
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.TableLayoutPanelMain.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStripRight.ResumeLayout(False)
        Me.ToolStripRight.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents TableLayoutPanelMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tsbtnBeg As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnForward As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnEnd As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripRight As System.Windows.Forms.ToolStrip
    Public WithEvents Tabs As TabToolStrip

End Class
