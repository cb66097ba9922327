<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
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

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ribbon1))
        Me.Tab2 = Me.Factory.CreateRibbonTab
        Me.Group2 = Me.Factory.CreateRibbonGroup
        Me.Button1 = Me.Factory.CreateRibbonButton
        Me.Button2 = Me.Factory.CreateRibbonButton
        Me.Group4 = Me.Factory.CreateRibbonGroup
        Me.Button3 = Me.Factory.CreateRibbonButton
        Me.Button4 = Me.Factory.CreateRibbonButton
        Me.Button8 = Me.Factory.CreateRibbonButton
        Me.Group3 = Me.Factory.CreateRibbonGroup
        Me.Menu1 = Me.Factory.CreateRibbonMenu
        Me.Button12 = Me.Factory.CreateRibbonButton
        Me.Button6 = Me.Factory.CreateRibbonButton
        Me.Separator1 = Me.Factory.CreateRibbonSeparator
        Me.Button13 = Me.Factory.CreateRibbonButton
        Me.Menu2 = Me.Factory.CreateRibbonMenu
        Me.Button11 = Me.Factory.CreateRibbonButton
        Me.Button15 = Me.Factory.CreateRibbonButton
        Me.Menu3 = Me.Factory.CreateRibbonMenu
        Me.Button18 = Me.Factory.CreateRibbonButton
        Me.Separator4 = Me.Factory.CreateRibbonSeparator
        Me.Button16 = Me.Factory.CreateRibbonButton
        Me.Button17 = Me.Factory.CreateRibbonButton
        Me.Button21 = Me.Factory.CreateRibbonButton
        Me.Button19 = Me.Factory.CreateRibbonButton
        Me.Separator3 = Me.Factory.CreateRibbonSeparator
        Me.Button14 = Me.Factory.CreateRibbonButton
        Me.Separator2 = Me.Factory.CreateRibbonSeparator
        Me.Button10 = Me.Factory.CreateRibbonButton
        Me.Button20 = Me.Factory.CreateRibbonButton
        Me.Separator6 = Me.Factory.CreateRibbonSeparator
        Me.Button9 = Me.Factory.CreateRibbonButton
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.Button5 = Me.Factory.CreateRibbonButton
        Me.Button7 = Me.Factory.CreateRibbonButton
        Me.Tab2.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Group4.SuspendLayout()
        Me.Group3.SuspendLayout()
        Me.Group1.SuspendLayout()
        '
        'Tab2
        '
        Me.Tab2.Groups.Add(Me.Group2)
        Me.Tab2.Groups.Add(Me.Group4)
        Me.Tab2.Groups.Add(Me.Group3)
        Me.Tab2.Groups.Add(Me.Group1)
        Me.Tab2.Label = "GIS"
        Me.Tab2.Name = "Tab2"
        '
        'Group2
        '
        Me.Group2.Items.Add(Me.Button1)
        Me.Group2.Items.Add(Me.Button2)
        Me.Group2.Label = "GUI"
        Me.Group2.Name = "Group2"
        '
        'Button1
        '
        Me.Button1.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Label = "Map"
        Me.Button1.Name = "Button1"
        Me.Button1.ScreenTip = "Map Panel"
        Me.Button1.ShowImage = True
        Me.Button1.SuperTip = "Display panel with a map."
        '
        'Button2
        '
        Me.Button2.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Label = "Legend"
        Me.Button2.Name = "Button2"
        Me.Button2.ScreenTip = "Legend Panel"
        Me.Button2.ShowImage = True
        Me.Button2.SuperTip = "Display panel with a map legend."
        '
        'Group4
        '
        Me.Group4.Items.Add(Me.Button3)
        Me.Group4.Items.Add(Me.Button4)
        Me.Group4.Items.Add(Me.Button8)
        Me.Group4.Label = "Map Layer"
        Me.Group4.Name = "Group4"
        '
        'Button3
        '
        Me.Button3.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Label = "Add Layer"
        Me.Button3.Name = "Button3"
        Me.Button3.ScreenTip = "Add Map Layer"
        Me.Button3.ShowImage = True
        Me.Button3.SuperTip = "Add Shape File layer to the map."
        '
        'Button4
        '
        Me.Button4.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Label = "Attribute Table"
        Me.Button4.Name = "Button4"
        Me.Button4.ScreenTip = "Show Attribute Table"
        Me.Button4.ShowImage = True
        Me.Button4.SuperTip = "Display attribute table of Shape File layer selected in Legend panel."
        '
        'Button8
        '
        Me.Button8.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.Label = "Save Layer"
        Me.Button8.Name = "Button8"
        Me.Button8.ScreenTip = "Save Shape File layer"
        Me.Button8.ShowImage = True
        Me.Button8.SuperTip = "Save Shape File layer selected in Legend panel to disk."
        '
        'Group3
        '
        Me.Group3.Items.Add(Me.Menu1)
        Me.Group3.Items.Add(Me.Menu2)
        Me.Group3.Items.Add(Me.Menu3)
        Me.Group3.Label = "Functions"
        Me.Group3.Name = "Group3"
        '
        'Menu1
        '
        Me.Menu1.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Menu1.Image = CType(resources.GetObject("Menu1.Image"), System.Drawing.Image)
        Me.Menu1.Items.Add(Me.Button12)
        Me.Menu1.Items.Add(Me.Button6)
        Me.Menu1.Items.Add(Me.Separator1)
        Me.Menu1.Items.Add(Me.Button13)
        Me.Menu1.Label = "Excel To GIS"
        Me.Menu1.Name = "Menu1"
        Me.Menu1.ScreenTip = "Excel To GIS"
        Me.Menu1.ShowImage = True
        Me.Menu1.SuperTip = "Functions for data importing from Excel table to Map layer."
        '
        'Button12
        '
        Me.Button12.Label = "Create New Layer"
        Me.Button12.Name = "Button12"
        Me.Button12.ScreenTip = "Create New Layer"
        Me.Button12.ShowImage = True
        Me.Button12.SuperTip = "Create new map layer from Excel table data."
        '
        'Button6
        '
        Me.Button6.Label = "Create New Layer (WKT)"
        Me.Button6.Name = "Button6"
        Me.Button6.ScreenTip = "Create New Layer"
        Me.Button6.ShowImage = True
        Me.Button6.SuperTip = "Create new map layer from Excel table data where geometry coordinates are stored " & _
            "in the form of Well Known Text (WKT)"
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        '
        'Button13
        '
        Me.Button13.Label = "Update Layer"
        Me.Button13.Name = "Button13"
        Me.Button13.ScreenTip = "Update "
        Me.Button13.ShowImage = True
        Me.Button13.SuperTip = "Update map layer with data from Excel table."
        '
        'Menu2
        '
        Me.Menu2.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Menu2.Image = CType(resources.GetObject("Menu2.Image"), System.Drawing.Image)
        Me.Menu2.Items.Add(Me.Button11)
        Me.Menu2.Items.Add(Me.Button15)
        Me.Menu2.Label = "GIS To Excel"
        Me.Menu2.Name = "Menu2"
        Me.Menu2.ScreenTip = "GIS to Excel"
        Me.Menu2.ShowImage = True
        Me.Menu2.SuperTip = "Functions for data importing from Map layer to Excel Table."
        '
        'Button11
        '
        Me.Button11.Label = "Export Map Data"
        Me.Button11.Name = "Button11"
        Me.Button11.ScreenTip = "Export Map Data"
        Me.Button11.ShowImage = True
        Me.Button11.SuperTip = "Export map layer data to Excel table."
        '
        'Button15
        '
        Me.Button15.Label = "Update Excel Table"
        Me.Button15.Name = "Button15"
        Me.Button15.ScreenTip = "Update Excel Table"
        Me.Button15.ShowImage = True
        Me.Button15.SuperTip = "Update existing Excel table with data from selected map layer."
        '
        'Menu3
        '
        Me.Menu3.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Menu3.Image = CType(resources.GetObject("Menu3.Image"), System.Drawing.Image)
        Me.Menu3.Items.Add(Me.Button18)
        Me.Menu3.Items.Add(Me.Separator4)
        Me.Menu3.Items.Add(Me.Button16)
        Me.Menu3.Items.Add(Me.Button17)
        Me.Menu3.Items.Add(Me.Button21)
        Me.Menu3.Items.Add(Me.Button19)
        Me.Menu3.Items.Add(Me.Separator3)
        Me.Menu3.Items.Add(Me.Button14)
        Me.Menu3.Items.Add(Me.Separator2)
        Me.Menu3.Items.Add(Me.Button10)
        Me.Menu3.Items.Add(Me.Button20)
        Me.Menu3.Items.Add(Me.Separator6)
        Me.Menu3.Items.Add(Me.Button9)
        Me.Menu3.Label = "Special"
        Me.Menu3.Name = "Menu3"
        Me.Menu3.ScreenTip = "Special Functions"
        Me.Menu3.ShowImage = True
        Me.Menu3.SuperTip = "Specialized spatial functions."
        '
        'Button18
        '
        Me.Button18.Label = "Stats in Polygons"
        Me.Button18.Name = "Button18"
        Me.Button18.ScreenTip = "Polygons Statistics"
        Me.Button18.ShowImage = True
        Me.Button18.SuperTip = "Statistically process data spatial from one layer in polygons of second layer."
        '
        'Separator4
        '
        Me.Separator4.Name = "Separator4"
        '
        'Button16
        '
        Me.Button16.Label = "Intersect Layer"
        Me.Button16.Name = "Button16"
        Me.Button16.ScreenTip = "Intersect Map Layer"
        Me.Button16.ShowImage = True
        Me.Button16.SuperTip = "Intersect one map layer using second layer."
        '
        'Button17
        '
        Me.Button17.Label = "Create Buffer"
        Me.Button17.Name = "Button17"
        Me.Button17.ScreenTip = "Create Buffer"
        Me.Button17.ShowImage = True
        Me.Button17.SuperTip = "Create Butter polygons for individual features in map layer."
        '
        'Button21
        '
        Me.Button21.Label = "Color Palette"
        Me.Button21.Name = "Button21"
        Me.Button21.ScreenTip = "Change Layer Color Palette"
        Me.Button21.ShowImage = True
        Me.Button21.SuperTip = "Change Default Color Scale Palette"
        '
        'Button19
        '
        Me.Button19.Label = "Change Visual Properties"
        Me.Button19.Name = "Button19"
        Me.Button19.ShowImage = True
        '
        'Separator3
        '
        Me.Separator3.Name = "Separator3"
        '
        'Button14
        '
        Me.Button14.Label = "Import from GPX"
        Me.Button14.Name = "Button14"
        Me.Button14.ScreenTip = "Import from GPX file"
        Me.Button14.ShowImage = True
        Me.Button14.SuperTip = "Import data from GPX file"
        '
        'Separator2
        '
        Me.Separator2.Name = "Separator2"
        '
        'Button10
        '
        Me.Button10.Label = "Export To KML"
        Me.Button10.Name = "Button10"
        Me.Button10.ScreenTip = "Export To KML"
        Me.Button10.ShowImage = True
        Me.Button10.SuperTip = "Export selected map layer or the entire map to KML file for use in Google Earth."
        '
        'Button20
        '
        Me.Button20.Label = "Export To GeoJSON"
        Me.Button20.Name = "Button20"
        Me.Button20.ScreenTip = "Export To GeoJSON File"
        Me.Button20.ShowImage = True
        Me.Button20.SuperTip = "Export selected map layer or the entire map to KML file for use in Google Earth."
        '
        'Separator6
        '
        Me.Separator6.Name = "Separator6"
        '
        'Button9
        '
        Me.Button9.Label = "Publish / Share Map"
        Me.Button9.Name = "Button9"
        Me.Button9.ScreenTip = "Publish your map ontline"
        Me.Button9.ShowImage = True
        Me.Button9.SuperTip = "Create map that can be published and shared online using the Leaflet js"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.Button5)
        Me.Group1.Items.Add(Me.Button7)
        Me.Group1.Name = "Group1"
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Label = "About"
        Me.Button5.Name = "Button5"
        Me.Button5.ScreenTip = "About GIS.XL Add-in"
        Me.Button5.ShowImage = True
        Me.Button5.SuperTip = "Show info about GIS.XL Add-in."
        '
        'Button7
        '
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.Label = "License"
        Me.Button7.Name = "Button7"
        Me.Button7.ScreenTip = "Add-in Licensing"
        Me.Button7.ShowImage = True
        Me.Button7.SuperTip = "Register or Detach your license."
        '
        'Ribbon1
        '
        Me.Name = "Ribbon1"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.Tab2)
        Me.Tab2.ResumeLayout(False)
        Me.Tab2.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.Group4.ResumeLayout(False)
        Me.Group4.PerformLayout()
        Me.Group3.ResumeLayout(False)
        Me.Group3.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()

    End Sub

    Friend WithEvents Tab2 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Button1 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button2 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button3 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button4 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button5 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Button7 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group3 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Menu1 As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Button12 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button13 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Menu2 As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Button11 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Menu3 As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Button10 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button15 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button16 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button17 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button18 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Separator3 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Group4 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Button8 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button6 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Separator1 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Button9 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Separator4 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Separator2 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Button14 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button20 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Separator6 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Button21 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button19 As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
