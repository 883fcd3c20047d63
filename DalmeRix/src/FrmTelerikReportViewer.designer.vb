<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTelerikReportViewer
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTelerikReportViewer))
        Me.BtmPanel = New System.Windows.Forms.Panel()
        Me.PanelGraphBtn = New System.Windows.Forms.Panel()
        Me.BtnGraphGenerator = New System.Windows.Forms.Button()
        Me.PanelAdvancedSearch = New System.Windows.Forms.Panel()
        Me.BtnFind = New Telerik.WinControls.UI.RadButton()
        Me.chkshowdetails = New System.Windows.Forms.CheckBox()
        Me.PanelPaperSize = New System.Windows.Forms.Panel()
        Me.txtpapersize = New System.Windows.Forms.ComboBox()
        Me.lblpapersize = New System.Windows.Forms.Label()
        Me.PanelSort = New System.Windows.Forms.Panel()
        Me.txtsortby = New System.Windows.Forms.ComboBox()
        Me.lblsortby = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtzoom = New System.Windows.Forms.Label()
        Me.ZoomTrackBar = New System.Windows.Forms.TrackBar()
        Me.PanelFeaturesBtn = New System.Windows.Forms.Panel()
        Me.BtnFeaturesMenu = New Telerik.WinControls.UI.RadDropDownButton()
        Me.MnuBtnEmailReport = New Telerik.WinControls.UI.RadMenuItem()
        Me.RadMenuSeparatorItem1 = New Telerik.WinControls.UI.RadMenuSeparatorItem()
        Me.MnuBtnApplyTemplate = New Telerik.WinControls.UI.RadMenuItem()
        Me.MnuBtnCancelTemplate = New Telerik.WinControls.UI.RadMenuItem()
        Me.MnuBtnAdvancedSetup = New Telerik.WinControls.UI.RadMenuItem()
        Me.RadMnuLine_OverCloseReport = New Telerik.WinControls.UI.RadMenuSeparatorItem()
        Me.MnuBtnClose = New Telerik.WinControls.UI.RadMenuItem()
        Me.RepViewer1 = New Telerik.ReportViewer.WinForms.ReportViewer()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TxtAppliedFilters = New System.Windows.Forms.TextBox()
        Me.BtmPanel.SuspendLayout()
        Me.PanelGraphBtn.SuspendLayout()
        Me.PanelAdvancedSearch.SuspendLayout()
        CType(Me.BtnFind, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelPaperSize.SuspendLayout()
        Me.PanelSort.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ZoomTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelFeaturesBtn.SuspendLayout()
        CType(Me.BtnFeaturesMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtmPanel
        '
        Me.BtmPanel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BtmPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BtmPanel.Controls.Add(Me.PanelGraphBtn)
        Me.BtmPanel.Controls.Add(Me.PanelAdvancedSearch)
        Me.BtmPanel.Controls.Add(Me.chkshowdetails)
        Me.BtmPanel.Controls.Add(Me.PanelPaperSize)
        Me.BtmPanel.Controls.Add(Me.PanelSort)
        Me.BtmPanel.Controls.Add(Me.Panel2)
        Me.BtmPanel.Controls.Add(Me.PanelFeaturesBtn)
        resources.ApplyResources(Me.BtmPanel, "BtmPanel")
        Me.BtmPanel.Name = "BtmPanel"
        '
        'PanelGraphBtn
        '
        Me.PanelGraphBtn.Controls.Add(Me.BtnGraphGenerator)
        resources.ApplyResources(Me.PanelGraphBtn, "PanelGraphBtn")
        Me.PanelGraphBtn.Name = "PanelGraphBtn"
        '
        'BtnGraphGenerator
        '
        Me.BtnGraphGenerator.BackgroundImage = My.Resources.Resources.Graph_small
        resources.ApplyResources(Me.BtnGraphGenerator, "BtnGraphGenerator")
        Me.BtnGraphGenerator.Name = "BtnGraphGenerator"
        Me.ToolTip1.SetToolTip(Me.BtnGraphGenerator, resources.GetString("BtnGraphGenerator.ToolTip"))
        Me.BtnGraphGenerator.UseVisualStyleBackColor = True
        '
        'PanelAdvancedSearch
        '
        Me.PanelAdvancedSearch.Controls.Add(Me.BtnFind)
        resources.ApplyResources(Me.PanelAdvancedSearch, "PanelAdvancedSearch")
        Me.PanelAdvancedSearch.Name = "PanelAdvancedSearch"
        '
        'BtnFind
        '
        resources.ApplyResources(Me.BtnFind, "BtnFind")
        Me.BtnFind.Name = "BtnFind"
        Me.ToolTip1.SetToolTip(Me.BtnFind, resources.GetString("BtnFind.ToolTip"))
        '
        'chkshowdetails
        '
        resources.ApplyResources(Me.chkshowdetails, "chkshowdetails")
        Me.chkshowdetails.ForeColor = System.Drawing.Color.RoyalBlue
        Me.chkshowdetails.Name = "chkshowdetails"
        Me.ToolTip1.SetToolTip(Me.chkshowdetails, resources.GetString("chkshowdetails.ToolTip"))
        Me.chkshowdetails.UseVisualStyleBackColor = True
        '
        'PanelPaperSize
        '
        Me.PanelPaperSize.Controls.Add(Me.txtpapersize)
        Me.PanelPaperSize.Controls.Add(Me.lblpapersize)
        resources.ApplyResources(Me.PanelPaperSize, "PanelPaperSize")
        Me.PanelPaperSize.Name = "PanelPaperSize"
        '
        'txtpapersize
        '
        Me.txtpapersize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtpapersize.FormattingEnabled = True
        resources.ApplyResources(Me.txtpapersize, "txtpapersize")
        Me.txtpapersize.Name = "txtpapersize"
        '
        'lblpapersize
        '
        resources.ApplyResources(Me.lblpapersize, "lblpapersize")
        Me.lblpapersize.Name = "lblpapersize"
        '
        'PanelSort
        '
        Me.PanelSort.Controls.Add(Me.txtsortby)
        Me.PanelSort.Controls.Add(Me.lblsortby)
        resources.ApplyResources(Me.PanelSort, "PanelSort")
        Me.PanelSort.Name = "PanelSort"
        '
        'txtsortby
        '
        Me.txtsortby.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtsortby.FormattingEnabled = True
        resources.ApplyResources(Me.txtsortby, "txtsortby")
        Me.txtsortby.Name = "txtsortby"
        '
        'lblsortby
        '
        resources.ApplyResources(Me.lblsortby, "lblsortby")
        Me.lblsortby.Name = "lblsortby"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtzoom)
        Me.Panel2.Controls.Add(Me.ZoomTrackBar)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'txtzoom
        '
        resources.ApplyResources(Me.txtzoom, "txtzoom")
        Me.txtzoom.ForeColor = System.Drawing.Color.Maroon
        Me.txtzoom.Name = "txtzoom"
        Me.ToolTip1.SetToolTip(Me.txtzoom, resources.GetString("txtzoom.ToolTip"))
        '
        'ZoomTrackBar
        '
        resources.ApplyResources(Me.ZoomTrackBar, "ZoomTrackBar")
        Me.ZoomTrackBar.Maximum = 400
        Me.ZoomTrackBar.Minimum = 50
        Me.ZoomTrackBar.Name = "ZoomTrackBar"
        Me.ZoomTrackBar.Value = 100
        '
        'PanelFeaturesBtn
        '
        Me.PanelFeaturesBtn.Controls.Add(Me.BtnFeaturesMenu)
        resources.ApplyResources(Me.PanelFeaturesBtn, "PanelFeaturesBtn")
        Me.PanelFeaturesBtn.Name = "PanelFeaturesBtn"
        '
        'BtnFeaturesMenu
        '
        resources.ApplyResources(Me.BtnFeaturesMenu, "BtnFeaturesMenu")
        Me.BtnFeaturesMenu.Items.AddRange(New Telerik.WinControls.RadItem() {Me.MnuBtnEmailReport, Me.RadMenuSeparatorItem1, Me.MnuBtnApplyTemplate, Me.MnuBtnCancelTemplate, Me.MnuBtnAdvancedSetup, Me.RadMnuLine_OverCloseReport, Me.MnuBtnClose})
        Me.BtnFeaturesMenu.Name = "BtnFeaturesMenu"
        '
        'MnuBtnEmailReport
        '
        resources.ApplyResources(Me.MnuBtnEmailReport, "MnuBtnEmailReport")
        Me.MnuBtnEmailReport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MnuBtnEmailReport.Name = "MnuBtnEmailReport"
        Me.MnuBtnEmailReport.Visibility = Telerik.WinControls.ElementVisibility.Visible
        '
        'RadMenuSeparatorItem1
        '
        resources.ApplyResources(Me.RadMenuSeparatorItem1, "RadMenuSeparatorItem1")
        Me.RadMenuSeparatorItem1.Name = "RadMenuSeparatorItem1"
        Me.RadMenuSeparatorItem1.Visibility = Telerik.WinControls.ElementVisibility.Visible
        '
        'MnuBtnApplyTemplate
        '
        resources.ApplyResources(Me.MnuBtnApplyTemplate, "MnuBtnApplyTemplate")
        Me.MnuBtnApplyTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MnuBtnApplyTemplate.Name = "MnuBtnApplyTemplate"
        Me.MnuBtnApplyTemplate.Visibility = Telerik.WinControls.ElementVisibility.Visible
        '
        'MnuBtnCancelTemplate
        '
        resources.ApplyResources(Me.MnuBtnCancelTemplate, "MnuBtnCancelTemplate")
        Me.MnuBtnCancelTemplate.Enabled = False
        Me.MnuBtnCancelTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MnuBtnCancelTemplate.Name = "MnuBtnCancelTemplate"
        Me.MnuBtnCancelTemplate.Visibility = Telerik.WinControls.ElementVisibility.Visible
        '
        'MnuBtnAdvancedSetup
        '
        resources.ApplyResources(Me.MnuBtnAdvancedSetup, "MnuBtnAdvancedSetup")
        Me.MnuBtnAdvancedSetup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MnuBtnAdvancedSetup.Name = "MnuBtnAdvancedSetup"
        Me.MnuBtnAdvancedSetup.Visibility = Telerik.WinControls.ElementVisibility.Visible
        '
        'RadMnuLine_OverCloseReport
        '
        resources.ApplyResources(Me.RadMnuLine_OverCloseReport, "RadMnuLine_OverCloseReport")
        Me.RadMnuLine_OverCloseReport.Name = "RadMnuLine_OverCloseReport"
        Me.RadMnuLine_OverCloseReport.Visibility = Telerik.WinControls.ElementVisibility.Visible
        '
        'MnuBtnClose
        '
        resources.ApplyResources(Me.MnuBtnClose, "MnuBtnClose")
        Me.MnuBtnClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MnuBtnClose.Name = "MnuBtnClose"
        Me.MnuBtnClose.Visibility = Telerik.WinControls.ElementVisibility.Visible
        '
        'RepViewer1
        '
        resources.ApplyResources(Me.RepViewer1, "RepViewer1")
        Me.RepViewer1.Name = "RepViewer1"
        '
        'TxtAppliedFilters
        '
        Me.TxtAppliedFilters.BackColor = System.Drawing.Color.Maroon
        resources.ApplyResources(Me.TxtAppliedFilters, "TxtAppliedFilters")
        Me.TxtAppliedFilters.ForeColor = System.Drawing.Color.White
        Me.TxtAppliedFilters.Name = "TxtAppliedFilters"
        '
        'FrmTelerikReportViewer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RepViewer1)
        Me.Controls.Add(Me.TxtAppliedFilters)
        Me.Controls.Add(Me.BtmPanel)
        Me.DoubleBuffered = True
        Me.KeyPreview = True
        Me.Name = "FrmTelerikReportViewer"
        Me.BtmPanel.ResumeLayout(False)
        Me.BtmPanel.PerformLayout()
        Me.PanelGraphBtn.ResumeLayout(False)
        Me.PanelAdvancedSearch.ResumeLayout(False)
        CType(Me.BtnFind, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelPaperSize.ResumeLayout(False)
        Me.PanelSort.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.ZoomTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelFeaturesBtn.ResumeLayout(False)
        Me.PanelFeaturesBtn.PerformLayout()
        CType(Me.BtnFeaturesMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtmPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ZoomTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents txtzoom As System.Windows.Forms.Label
    Friend WithEvents RepViewer1 As Telerik.ReportViewer.WinForms.ReportViewer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkshowdetails As System.Windows.Forms.CheckBox
    Friend WithEvents txtsortby As System.Windows.Forms.ComboBox
    Friend WithEvents PanelSort As System.Windows.Forms.Panel
    Friend WithEvents PanelPaperSize As System.Windows.Forms.Panel
    Friend WithEvents txtpapersize As System.Windows.Forms.ComboBox
    Friend WithEvents BtnFeaturesMenu As Telerik.WinControls.UI.RadDropDownButton
    Friend WithEvents MnuBtnEmailReport As Telerik.WinControls.UI.RadMenuItem
    Friend WithEvents RadMenuSeparatorItem1 As Telerik.WinControls.UI.RadMenuSeparatorItem
    Friend WithEvents MnuBtnClose As Telerik.WinControls.UI.RadMenuItem
    Friend WithEvents RadMnuLine_OverCloseReport As Telerik.WinControls.UI.RadMenuSeparatorItem
    Friend WithEvents MnuBtnAdvancedSetup As Telerik.WinControls.UI.RadMenuItem
    Friend WithEvents PanelFeaturesBtn As System.Windows.Forms.Panel
    Friend WithEvents lblsortby As System.Windows.Forms.Label
    Friend WithEvents lblpapersize As System.Windows.Forms.Label
    Friend WithEvents MnuBtnApplyTemplate As Telerik.WinControls.UI.RadMenuItem
    Friend WithEvents MnuBtnCancelTemplate As Telerik.WinControls.UI.RadMenuItem
    Friend WithEvents PanelAdvancedSearch As System.Windows.Forms.Panel
    Friend WithEvents BtnFind As Telerik.WinControls.UI.RadButton
    Friend WithEvents TxtAppliedFilters As System.Windows.Forms.TextBox
    Friend WithEvents BtnGraphGenerator As System.Windows.Forms.Button
    Friend WithEvents PanelGraphBtn As System.Windows.Forms.Panel
End Class
