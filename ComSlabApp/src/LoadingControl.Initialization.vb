' Fills the loading editor from the current project's Loading object: the uniform-load text boxes,
' the parallel-load grid and, through further Init calls, the perpendicular and point-load
' sections. The constructor fills the controls only when a project already exists, then builds
' three colour palettes. LoadData is the refresh path: it detaches the ValueChanged handlers,
' repopulates every section through InitUI, then reattaches them. Because of this, the values
' written into the text boxes during a refresh do not reach Txt_ValueChanged. InitUI stores the
' Loading object in the loading field, and every section method reads from that field.
Imports Infragistics.Win.UltraWinGrid
Imports ComSlabController
Imports GLib
Imports ComSlabRes
Partial Public Class LoadingControl
    Inherits System.Windows.Forms.UserControl

    ' **************************************************************
    ' to use in showing an error msg in the main form
    ' }
    ' }
    ' ************************************************************** 

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If ProjectManager.Project IsNot Nothing Then
            ' InitUI dereferences ProjectManager.Project, so it is skipped when no project is
            ' open, and the controls stay at their designer values until LoadData is called.
            InitUI()

        End If

        ' There are three palettes, one per load kind: 5 reds for parallel loads, 10 blues for
        ' perpendicular loads and 5 greens for point loads.
        parallel_ColorList = New List(Of Color)
        perp_ColorList = New List(Of Color)
        point_ColorList = New List(Of Color)

        ' Set parallel  color list 
        parallel_ColorList.Add(Color.DarkRed)
        parallel_ColorList.Add(Color.Red)
        parallel_ColorList.Add(Color.IndianRed)
        parallel_ColorList.Add(Color.Tomato)
        parallel_ColorList.Add(Color.LightSalmon)

        'Set Perpendicular  color list 
        perp_ColorList.Add(Color.Navy)
        perp_ColorList.Add(Color.MediumBlue)
        perp_ColorList.Add(Color.DodgerBlue)
        perp_ColorList.Add(Color.RoyalBlue)
        perp_ColorList.Add(Color.DeepSkyBlue)
        perp_ColorList.Add(Color.SkyBlue)
        perp_ColorList.Add(Color.SteelBlue)
        perp_ColorList.Add(Color.CornflowerBlue)
        perp_ColorList.Add(Color.LightSteelBlue)
        perp_ColorList.Add(Color.Lavender)

        'Set Point color list
        point_ColorList.Add(Color.DarkGreen)
        point_ColorList.Add(Color.Green)
        point_ColorList.Add(Color.SeaGreen)
        point_ColorList.Add(Color.Lime)
        point_ColorList.Add(Color.GreenYellow)

    End Sub

    ''' <summary>
    ''' The order matters. Handlers come off before InitUI writes the values and go back on
    ''' afterwards, so a refresh never looks like a user edit. On the first call nothing is attached
    ''' yet, and removing an unattached handler does nothing in VB.
    ''' </summary>
    Public Sub LoadData()
        RemoveHandlers()
        InitUI()
        AddHandlers()
    End Sub

    ''' <summary>
    ''' These nine controls must match AddHandlers exactly. A control missing here would get a
    ''' second subscription on every LoadData and fire Txt_ValueChanged twice per edit.
    ''' </summary>
    Private Sub RemoveHandlers()
        RemoveHandler Me.screedDensityTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        RemoveHandler Me.screedDepthTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        RemoveHandler Me.partitionTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        RemoveHandler Me.imposedTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        RemoveHandler Me.numberOfPerpendicularLoadingTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        RemoveHandler Me.NumberOfParallelLoadsTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        RemoveHandler Me.finishesTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        RemoveHandler Me.ceilingServiceTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        RemoveHandler Me.numberOfpointLoadTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
    End Sub

    Private Sub AddHandlers()
        AddHandler Me.screedDensityTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        AddHandler Me.screedDepthTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        AddHandler Me.partitionTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        AddHandler Me.imposedTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        AddHandler Me.numberOfPerpendicularLoadingTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        AddHandler Me.NumberOfParallelLoadsTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        AddHandler Me.finishesTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        AddHandler Me.ceilingServiceTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
        AddHandler Me.numberOfpointLoadTxt.ValueChanged, AddressOf Me.Txt_ValueChanged
    End Sub

    ''' <summary>
    ''' The loading field must be assigned before the Init calls, because each of them reads from it
    ''' rather than from the project.
    ''' </summary>
    Private Sub InitUI()
        loading = ProjectManager.Project.Loading

        ' Set UDL
        InitUdl()

        ' Set Parallel Load
        InitParallel()

        ' Set Perpendicular Load
        InitPerpendicular()

        ' Set Point Load
        InitPointLoad()
    End Sub

#Region "UDL"
    ''' <summary>
    ''' Six UDL properties are copied into the text boxes, and VB converts each value to a string on
    ''' assignment.
    ''' </summary>
    Private Sub InitUdl()
        imposedTxt.Text = loading.UDL.ILoad_Ilo
        ceilingServiceTxt.Text = loading.UDL.ILoad_Scs
        partitionTxt.Text = loading.UDL.ILoad_Ilp
        screedDepthTxt.Text = loading.UDL.Slab_hs
        screedDensityTxt.Text = loading.UDL.Slab_RhoS
        finishesTxt.Text = loading.UDL.ILoad_Sfi
    End Sub
#End Region

#Region "Parallel"
    ''' <summary>
    ''' The count box and the grid both come from the same ParallelLoads collection, so the number
    ''' shown always equals the number of bound rows.
    ''' </summary>
    Private Sub InitParallel()

        ' Set number of parallel loads 
        NumberOfParallelLoadsTxt.Text = loading.ParallelLoads.Count()

        ' Set parallels grid 
        parallelLoadingGrid.DataSource = loading.ParallelLoads
        ' The band's columns come from the bound list, so the binding must happen before any
        ' Bands(0).Columns lookup below. Before that, the "Number" column would not exist.
        parallelLoadingGrid.DataBind()
        parallelLoadingGrid.EndInit()
        ' set layout style for each band
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns("Number").CellActivation = Activation.NoEdit
        ' ColumnLayout row-layout style is what makes the RowLayoutColumnInfo label sizes below
        ' take effect.
        parallelLoadingGrid.DisplayLayout.Bands(0).RowLayoutStyle = RowLayoutStyle.ColumnLayout

        ''''''' these settings maybe not necessary 
        parallelLoadingGrid.DisplayLayout.Bands(0).Override.AllowRowLayoutLabelSizing = RowLayoutSizing.Both
        ' Columns 0 to 6 each get the same header settings: a 1x1 minimum size and a preferred and
        ' actual label height of 30 with width 0. This indexing assumes the bound type exposes at
        ' least seven columns, and a smaller one makes Columns(6) throw.
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(0).RowLayoutColumnInfo.MinimumLabelSize = New Size(1, 1)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(0).RowLayoutColumnInfo.PreferredLabelSize = New Size(0, 30)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(0).RowLayoutColumnInfo.ActualLabelSize = New Size(0, 30)

        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(1).RowLayoutColumnInfo.MinimumLabelSize = New Size(1, 1)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(1).RowLayoutColumnInfo.PreferredLabelSize = New Size(0, 30)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(1).RowLayoutColumnInfo.ActualLabelSize = New Size(0, 30)

        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(2).RowLayoutColumnInfo.MinimumLabelSize = New Size(1, 1)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(2).RowLayoutColumnInfo.PreferredLabelSize = New Size(0, 30)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(2).RowLayoutColumnInfo.ActualLabelSize = New Size(0, 30)

        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(3).RowLayoutColumnInfo.MinimumLabelSize = New Size(1, 1)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(3).RowLayoutColumnInfo.PreferredLabelSize = New Size(0, 30)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(3).RowLayoutColumnInfo.ActualLabelSize = New Size(0, 30)

        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(4).RowLayoutColumnInfo.MinimumLabelSize = New Size(1, 1)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(4).RowLayoutColumnInfo.PreferredLabelSize = New Size(0, 30)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(4).RowLayoutColumnInfo.ActualLabelSize = New Size(0, 30)

        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(5).RowLayoutColumnInfo.MinimumLabelSize = New Size(1, 1)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(5).RowLayoutColumnInfo.PreferredLabelSize = New Size(0, 30)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(5).RowLayoutColumnInfo.ActualLabelSize = New Size(0, 30)

        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(6).RowLayoutColumnInfo.MinimumLabelSize = New Size(1, 1)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(6).RowLayoutColumnInfo.PreferredLabelSize = New Size(0, 30)
        parallelLoadingGrid.DisplayLayout.Bands(0).Columns(6).RowLayoutColumnInfo.ActualLabelSize = New Size(0, 30)

        ' EndInit is called a second time after the layout changes, so the grid finishes
        ' initialising with the final band settings.
        parallelLoadingGrid.EndInit()

        ' this method used to show color of each col in the grid 
        ShowParaLoadColors()

    End Sub

#End Region

End Class
