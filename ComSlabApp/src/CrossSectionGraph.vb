' Draws an editable cross-section of a composite deck slab from the current project: the concrete
' slab, the steel deck profile loaded from a DXF resource, mesh or fiber reinforcement, studs,
' bars, dimension leaders and three captions. Init builds the editor, canvas, layers, captions and
' the mesh leaders once, and showGraph then rebuilds the picture from ProjectManager.Project each
' time it is called. showGraph must run GetSlabLength first, because it sets SlabDepth, the deck
' key that the clamping, stud, bar, arrow and font methods all branch on. Hover and click handlers
' on the canvas highlight pickable parts and raise SetFocus with a property key.
Imports System.IO
Imports Sci.Graphics
Imports Sci.Graphics.Dimensions
Imports GLib.GDrawing
Imports System.Drawing.Drawing2D
Imports ComSlabRes
Imports netDxf
Imports ComSlabController

Public Class CrossSectionGraph

    ''' <summary>
    ''' Hosts the drawing canvas; Init docks it to fill this control.
    ''' </summary>
    Private editor As GLib.GEditor

    Private DrawingCanvas As GLib.GDrawing.GDrawingCanvas

    ''' <summary>
    ''' Red caption with the mesh cover; hidden when the fiber option is chosen, and clicking it
    ''' raises SetFocus("meshCover").
    ''' </summary>
    Private meshCoverTxt As GLib.GDrawing.GElement.GText
    ''' <summary>
    ''' Caption with the bar axis distance; detached from the canvas when the bar diameter is zero,
    ''' and clicking it raises SetFocus("barAxis").
    ''' </summary>
    Private barAxisTxt As GLib.GDrawing.GElement.GText
    Private deckTxt As GLib.GDrawing.GElement.GText

    ''' <summary>
    ''' Composite slab element; Init adds it at index 0 of mainLayer, and showGraph reads it back
    ''' from that index.
    ''' </summary>
    Private slab As SciGDeckSlab

    Private mesh As SciGDeckSlab.GMesh

    Private mainLayer As GLib.GDrawing.GElement.GLayer

    Private DXFPath As String = System.Windows.Forms.Application.StartupPath + "\\DXF Profiles"
    ''' <summary>
    ''' Deck depth key taken from the deck name by GetSlabLength; only 46, 51, 55, 60, 80, 100, 210
    ''' and 225 match a branch in the position tables, and any other value falls through to
    ''' defaults.
    ''' </summary>
    Private SlabDepth As Double

    Private hatchBruch As HatchBrush

    'Dimensiones
    Private meshDim1 As SciGDimLeader
    ''' <summary>
    ''' Leaders on either side of the mesh cover; meshDim1 is fixed and UpdateMeshArrows moves
    ''' meshDim2 by the cover.
    ''' </summary>
    Private meshDim2 As SciGDimLeader
    ''' <summary>
    ''' Layer that holds the bar leaders, so DrawBarArrows can discard them with one
    ''' RemoveAllChildren call before drawing new ones.
    ''' </summary>
    Private barLayer As GLib.GDrawing.GElement.GLayer

    Public Sub New()
        MyBase.New()
        Init()
    End Sub

    ''' <summary>
    ''' Creates every long-lived element once, in order: editor, main layer with the slab, captions,
    ''' mesh leaders and bar layer. Nothing here reads project data; showGraph fills in values and
    ''' positions afterwards.
    ''' </summary>
    Public Sub Init()
        'Crear editor:
        Me.editor = New GLib.GEditor()

        'Agregar a contenedor
        Me.DrawingCanvas = editor.DrawingCanvas

        'Creamos capa que contendrá los elementos de la grafica
        Me.mainLayer = New GLib.GDrawing.GElement.GLayer()
        ' Both layers use origin (0, 0) in control coordinates, so the fixed pixel positions used
        ' throughout share one frame.
        Me.mainLayer.SetOrigin(0, 0, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)

        'Creamos el deck a partir de un hijo de SciGCompositeElement
        'llamado SciGDeck
        Me.slab = New SciGDeckSlab()

        'Agregamos la lisa a la capa
        Me.mainLayer.AddChild(0, Me.slab)

        'Agreogamos al DrawingCanvas:
        Me.DrawingCanvas.AddChild(Me.mainLayer)

        'Creamos texto de cover de malla
        Me.meshCoverTxt = GLib.GDrawing.GElement.GText.CreateText()
        ' Starting position only; SetFontSize re-centres this caption after each font change.
        Me.meshCoverTxt.SetCenter(190, 50, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        Me.meshCoverTxt.Pickable = True
        Me.meshCoverTxt.Pen = New Pen(Color.Red)
        Me.meshCoverTxt.Draggable = False

        'Creamos texto del Bar
        Me.barAxisTxt = GLib.GDrawing.GElement.GText.CreateText()
        Me.barAxisTxt.Font = New Font(Me.barAxisTxt.Font.FontFamily, 10)
        Me.barAxisTxt.Pickable = True
        Me.barAxisTxt.Draggable = False
        Me.barAxisTxt.Pen = Pens.Black

        'Creamos texto de la lámina
        Me.deckTxt = GLib.GDrawing.GElement.GText.CreateText()
        Me.deckTxt.Font = New Font(Me.deckTxt.Font.FontFamily, 10)
        Me.deckTxt.Pickable = False
        Me.deckTxt.Draggable = False
        Me.deckTxt.Pen = Pens.Black

        'Agregamos al canvas
        Me.DrawingCanvas.AddChild(Me.meshCoverTxt)
        Me.DrawingCanvas.AddChild(Me.barAxisTxt)
        Me.DrawingCanvas.AddChild(Me.deckTxt)

        'Init Mesh corner arrows
        InitMeshArrows()

        'Init Bar Arrows
        InitBarArrows()

        'Eliminar ejes del editor
        Me.DrawingCanvas.ShowAxes(False)

        'Add editor to user control
        Me.Controls.Add(Me.editor)
        Me.editor.Dock = DockStyle.Fill
    End Sub

#Region "Mesh Arrows"
    'Initialize Mesh corners arrows

    Private Sub InitMeshArrows()
        'Arrow 1
        meshDim1 = New SciGDimLeader()
        ' Three collinear points at x = 80; meshDim1 runs from y 60 up to y 35, above the slab
        ' top.
        Dim points1(2) As GLib.Vector3
        points1(0).X = 80
        points1(0).Y = 60
        points1(1).X = 80
        points1(1).Y = 50
        points1(2).X = 80
        points1(2).Y = 35
        meshDim1.AddPoints(points1, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        meshDim1.ArrowSize = 12
        meshDim1.Draggable = False
        'Arrow 2
        meshDim2 = New SciGDimLeader
        ' Starting points for the lower leader; UpdateMeshArrows replaces them with points shifted
        ' by the mesh cover.
        points1(0).X = 80
        points1(0).Y = 85
        points1(1).X = 80
        points1(1).Y = 100
        points1(2).X = 80
        points1(2).Y = 110
        meshDim2.AddPoints(points1, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        meshDim2.Draggable = False
        meshDim2.ArrowSize = 12

        Me.DrawingCanvas.AddChild(meshDim1)
        Me.DrawingCanvas.AddChild(meshDim2)
    End Sub

    ''' <summary>
    ''' Clears and re-adds both leaders' points. meshDim1 is redrawn at its fixed spot, and meshDim2
    ''' shifts down by Mesh_cover: with a cover of 20, its points land at y 80, 100 and 110.
    ''' </summary>
    Private Sub UpdateMeshArrows()
        'Limpiar puntos
        meshDim1.ClearAllPoints()
        'Arrow 1
        Dim points1(2) As GLib.Vector3
        points1(0).X = 80
        points1(0).Y = 60
        points1(1).X = 80
        points1(1).Y = 50
        points1(2).X = 80
        points1(2).Y = 35
        meshDim1.AddPoints(points1, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)

        meshDim2.ClearAllPoints()
        'Arrow 2
        points1(0).X = 80
        points1(0).Y = 60 + ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_cover
        points1(1).X = 80
        points1(1).Y = 80 + ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_cover
        points1(2).X = 80
        points1(2).Y = 90 + ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_cover
        meshDim2.AddPoints(points1, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
    End Sub

#End Region

#Region "Bar Arrows"
    ''' <summary>
    ''' Creates the empty bar layer; DrawBarArrows fills it on every showGraph call that has a
    ''' non-zero bar diameter.
    ''' </summary>
    Private Sub InitBarArrows()
        Me.barLayer = New GLib.GDrawing.GElement.GLayer()
        Me.barLayer.SetOrigin(0, 0, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)

        Me.DrawingCanvas.AddChild(Me.barLayer)
    End Sub

    ''' <summary>
    ''' Rebuilds the two vertical leaders that mark the bar axis distance, and places the bar
    ''' caption for the current deck. It reads slab.TotalDepth, so SetTotalDepth must already have
    ''' run.
    ''' </summary>
    Private Sub DrawBarArrows()
        Dim points1(2) As GLib.Vector3
        'Remove all childs
        Me.barLayer.RemoveAllChildren()
        Dim barDim1 As New SciGDimLeader()
        barDim1.ArrowSize = 12

        Dim barDim2 As New SciGDimLeader()
        barDim2.ArrowSize = 12

        Me.barLayer.AddChild(barDim1)
        Me.barLayer.AddChild(barDim2)

        Dim barHeight As Double = ProjectManager.Project.ComdeckStructure.Bar.Bar_yr
        Dim xPos As Double
        ' Each x value matches a bar x in SetBarLocations (the middle bar where there are three,
        ' the second of two for 55). Adding Bar_dia / 2 moves the leader to the bar's right edge:
        ' with SlabDepth 51 and a 12 mm bar, xPos is 259. Unknown depths leave xPos at 0 and the
        ' caption where it was.
        If SlabDepth = 46 Then
            xPos = 385 + ProjectManager.Project.ComdeckStructure.Bar.Bar_dia / 2
            Me.barAxisTxt.SetCenter(460, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        ElseIf SlabDepth = 51 Then
            xPos = 253 + ProjectManager.Project.ComdeckStructure.Bar.Bar_dia / 2
            Me.barAxisTxt.SetCenter(380, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        ElseIf SlabDepth = 55 Then
            xPos = 320 + ProjectManager.Project.ComdeckStructure.Bar.Bar_dia / 2
            Me.barAxisTxt.SetCenter(380, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        ElseIf SlabDepth = 60 Then
            xPos = 340 + ProjectManager.Project.ComdeckStructure.Bar.Bar_dia / 2
            Me.barAxisTxt.SetCenter(445, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        ElseIf SlabDepth = 80 Then
            xPos = 340 + ProjectManager.Project.ComdeckStructure.Bar.Bar_dia / 2
            Me.barAxisTxt.SetCenter(415, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        ElseIf SlabDepth = 100 Then
            xPos = 255 + ProjectManager.Project.ComdeckStructure.Bar.Bar_dia / 2
            Me.barAxisTxt.SetCenter(365, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        ElseIf SlabDepth = 210 Then
            xPos = 635 + ProjectManager.Project.ComdeckStructure.Bar.Bar_dia / 2
            Me.barAxisTxt.SetCenter(865, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        ElseIf SlabDepth = 225 Then
            xPos = 620 + ProjectManager.Project.ComdeckStructure.Bar.Bar_dia / 2
            Me.barAxisTxt.SetCenter(845, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        End If

        ' topPoint 60 equals the vertical offset that showGraph later gives the slab with
        ' OffsetTo(0, 60), so these y values line up with the slab's own coordinates.
        Dim topPoint As Double = 60
        Dim bottomPoint As Double = 25
        Dim middlePoint As Double = 10

        ' First leader sits at the bar axis and steps upward. With TotalDepth 120 and Bar_yr 30,
        ' its points are y 150, 140 and 125.
        points1(0).X = xPos
        points1(0).Y = Me.slab.TotalDepth + topPoint - barHeight
        points1(1).X = xPos
        points1(1).Y = Me.slab.TotalDepth + topPoint - middlePoint - barHeight
        points1(2).X = xPos
        points1(2).Y = Me.slab.TotalDepth + topPoint - bottomPoint - barHeight
        barDim1.AddPoints(points1, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)

        ' Second leader starts at the TotalDepth line, plus the same 60, and steps downward. With
        ' TotalDepth 120, its points are y 180, 190 and 205.
        points1(0).X = xPos
        points1(0).Y = Me.slab.TotalDepth + topPoint
        points1(1).X = xPos
        points1(1).Y = Me.slab.TotalDepth + topPoint + middlePoint
        points1(2).X = xPos
        points1(2).Y = Me.slab.TotalDepth + topPoint + bottomPoint
        barDim2.AddPoints(points1, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the whole section from ProjectManager.Project. Captions are set first, then length
    ''' and depth, reinforcement, the deck profile, fonts, studs, bars and pen widths.
    ''' UpdateGeometry comes only after all slab properties are set, and it is followed by the pick
    ''' settings, position, event wiring and zoom.
    ''' </summary>
    Public Sub showGraph()

        ' A Mesh_layer of "1" means one mesh, and any other value is described as "2 x" mesh.
        If ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_layer = "1" Then
            Me.meshCoverTxt.Text = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_cover.ToString() + " mm cover to " + ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_type + " mesh."
        Else
            Me.meshCoverTxt.Text = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_cover.ToString() + " mm cover to 2 x " + ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_type + " mesh."
        End If
        Me.barAxisTxt.Text = ProjectManager.Project.ComdeckStructure.Bar.Bar_yr.ToString() & " mm axis distance to " & ProjectManager.Project.ComdeckStructure.Bar.Bar_dia & " mm bar"
        Me.deckTxt.Text = ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name & " - " & ProjectManager.Project.ComdeckStructure.Sheeting.Thickness.ToString & " mm."

        'Obtener grafico
        Me.slab = DirectCast(Me.mainLayer.Children(0), SciGDeckSlab)

        If Me.slab Is Nothing Then
            Me.slab = New SciGDeckSlab()
        End If

        'Longitud de la lamina
        Me.slab.SlabLength = GetSlabLength()
        Me.slab.TopSlabLine.Width = Me.slab.SlabLength

        'Set total depth of slab and profile
        SetTotalDepth()

        'Set Cover dimension
        UpdateMeshArrows()

        'Peralte total
        If ProjectManager.CurrentProfile Is Nothing Then
            Me.slab.StudInfo.TotalDepth = 35
        Else
            Me.slab.StudInfo.TotalDepth = ProjectManager.CurrentProfile.deck_h + 35
        End If


        ' MESH SECTION
        If ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType = "1" Then
            'Add mesh
            Me.mesh = Me.slab.Mesh
            Me.mesh.MeshLength = Me.slab.SlabLength
            ' Mesh_layer "2" turns on the second mesh layer. The spacing of 250 and diameter of 5
            ' are fixed drawing values, not project data.
            Me.mesh.DoubleMesh = If(ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_layer = "2", True, False)
            Me.mesh.BarSpacing = 250
            Me.mesh.BarDiameter = 5
            Me.slab.MeshOffset = ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_cover
            Me.slab.Mesh.Visible = True
            Me.slab.Brush = Nothing
            Me.meshCoverTxt.Visible = True
            Me.meshDim1.Visible = True
            Me.meshDim2.Visible = True

            Me.slab.HatchBrush = Nothing

        Else
            ' FIBER SECTION
            Me.slab.Mesh.Visible = False
            Me.slab.HatchBrush = New HatchBrush(HatchStyle.Percent05, Color.Green, Color.Transparent)
            Me.meshCoverTxt.Visible = False
            Me.meshDim1.Visible = False
            Me.meshDim2.Visible = False
        End If

        ' DECK SECTION
        Dim route As String = GetProfileName()
        Dim aux = route.Replace("*", "").Replace(" (1.2)", "").Replace(" (0.75)", "")
        Dim file As StreamReader = ComSlabRes.MelneNiaResourcesManager.GetResourceFile(aux, "DXF Profiles")
        If file Is Nothing Then
            file = ComSlabRes.MelneNiaResourcesManager.GetResourceFile("profile1.dxf", "DXF Profiles")
        End If

        Dim profile As Drawing2D.GraphicsPath = Nothing
        ' The stream is closed on both the success path and the exception path. A failed parse is
        ' swallowed and leaves profile as Nothing, which is what SetPath then receives.
        Try
            profile = GetPathFromDxfFile(file.BaseStream)
            file.Close()
        Catch ex As Exception
            If file IsNot Nothing Then
                file.Close()
            End If
        End Try

        If Me.slab.Deck Is Nothing Then
            Me.slab.Deck = New SciGDeckProfile()
        End If

        Me.slab.Deck.SetPath(profile)

        'Deck comparte total y offset
        Me.slab.DeckOffset = slab.TotalDepth

        '' Font size for texts
        SetFontSize()

        'Stud
        Me.slab.StudInfo.Diameter = Utilities.ToDouble(ProjectManager.Project.ComdeckStructure.Studs.Stud_dia)
        If (Me.slab.StudInfo.Diameter = 0) Then
            Me.slab.StudLocations.Clear()
            'Additional object to display
            Me.slab.StudInfo.Visible = False
            ' With no studs, the head values and height are reset to fixed defaults and the stud
            ' element is hidden.
            Me.slab.StudInfo.HeadDiameter = 19
            Me.slab.StudInfo.HeadThk = 19
            Me.slab.StudInfo.TotalDepth = 35
        Else
            'Default head height of stud
            Me.slab.StudInfo.Visible = True
            ' Head is drawn 20 wider than the shank and as thick as the shank diameter: a 19 stud
            ' gets a 39-wide, 19-thick head.
            Me.slab.StudInfo.HeadDiameter = Me.slab.StudInfo.Diameter + 20
            Me.slab.StudInfo.HeadThk = Me.slab.StudInfo.Diameter
            SetStudLocations()
        End If

        'Refuerzo
        Me.slab.BarDiameter = Utilities.ToDouble(ProjectManager.Project.ComdeckStructure.Bar.Bar_dia)
        ' A zero bar diameter detaches the caption and hides the bar layer; the bar locations are
        ' left as they were.
        If (Me.slab.BarDiameter = 0) Then
            Me.DrawingCanvas.RemoveChild(Me.barAxisTxt)
            Me.barLayer.Visible = False
        Else
            ' Re-attaches the caption that an earlier zero-diameter call may have removed.
            ' Removing it first avoids adding it a second time when it is still attached.
            Me.DrawingCanvas.RemoveChild(Me.barAxisTxt)
            Me.DrawingCanvas.AddChild(Me.barAxisTxt)
            Me.barLayer.Visible = True
            SetBarLocations()
            DrawBarArrows()
        End If


        'Espesor de pared del perfil
        setThickness()

        ' Called after every slab property above is set, so the geometry is rebuilt from the final
        ' values.
        Me.slab.UpdateGeometry()

        ' PROPERTIES AND BEHAVIOUR SECTION
        Me.slab.StudInfo.Pickable = True
        Me.slab.Mesh.Pickable = True
        Me.slab.Pickable = True
        'This propertie allows selection of children elements
        Me.slab.ChildrenPickable = True

        '' Lock canvas
        Me.slab.Draggable = False
        ' Moves the slab down 60 in control coordinates; DrawBarArrows adds the same 60 so its
        ' leaders line up with the slab.
        Me.slab.OffsetTo(0, 60, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)

        'Add events
        AddEvents()

        'Restore
        Me.DrawingCanvas.AutoZoomToFitOnResize = True
        ' Fits the rebuilt drawing into view, and AutoZoomToFitOnResize keeps it fitted when the
        ' control is resized.
        Me.DrawingCanvas.ZoomToFit()
    End Sub

    ''' <summary>
    ''' Keeps the characters of Deck_EqName from index 8 onward, between "CF" and ".dxf". A name
    ''' shorter than 8 characters makes Substring throw.
    ''' </summary>
    Private Function GetProfileName() As String
        Return "CF" + ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName.Substring(8) & ".dxf"
    End Function

    ''' <summary>
    ''' Returns slab length in function of deck profile
    ''' </summary>
    ''' <returns>Double</returns>
    ''' <remarks></remarks>
    Private Function GetSlabLength() As Double

        'Caso Especial Melnenia 60 & SR 55
        '--------------------------------
        If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName.Contains("MelneNia E60") Then
            SlabDepth = 60

        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName.Contains("MelneNia SR") Then
            SlabDepth = 55
        Else
            'Fórmula común para todas las láminas
            SlabDepth = Double.Parse(ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName.Substring(8).Replace("+", "").Replace("(0.75)", "").Replace("(1.2)", ""))
        End If

        ' Declared Integer and widened to Double on return. A depth with no branch returns 0.
        Dim res As Integer = 0

        If SlabDepth = 46 Then

            'CF50-620+ CF38-7314(inches)a

            'CF50-620+   Para pedaceria
            'CF46-692    Para lamina
            res = 692

        ElseIf SlabDepth = 55 Then
            'CF55-620+   Para pedaceria 
            'CF55-600    Para lamina
            res = 600

        ElseIf SlabDepth = 60 Then
            'CF60-670+   Para pedaceria
            'CF60-600    Para lamina
            res = 600
        ElseIf SlabDepth = 80 Then
            'CF80-800+   Para pedaceria
            'CF80-600    Para lamina
            res = 600
        ElseIf SlabDepth = 51 Then
            'CF63-498+ CF50-620+ CF38-7314(inches)
            'CF50-620+   Para pedaceria
            'CF51-475    Para lamina
            res = 475
        ElseIf SlabDepth = 100 Then
            'CF100-750+  Para pedaceria
            'CF100-450   Para lamina
            res = 450
        ElseIf SlabDepth = 210 Then
            'CF225-1245+ CF210,25-1880+ CF210,50-3750+ CF210,75-5620+
            'CF210-2150+Para pedaceria
            'CF205-1200  Para lamina
            res = 1200
        ElseIf SlabDepth = 225 Then
            'CF225-1245+    Para pedaceria
            'CF225-2130+    Para pedaceria
            'CF225-1230     Para lamina
            res = 1230
        End If

        Return res
    End Function

    ''' <summary>
    ''' Define bar locations in function of deck profile
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetBarLocations()

        ' Cleared first so repeated calls don't add duplicates. Bars share the stud x positions
        ' and sit Bar_yr above the TotalDepth line: with TotalDepth 120 and Bar_yr 30, each bar is
        ' at y 90.
        slab.BarLocations.Clear()

        If SlabDepth = 46 Then
            slab.BarLocations.Add(New GLib.Vector3(160, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
            slab.BarLocations.Add(New GLib.Vector3(385, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
            slab.BarLocations.Add(New GLib.Vector3(610, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))

        ElseIf SlabDepth = 51 Then
            slab.BarLocations.Add(New GLib.Vector3(100, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
            slab.BarLocations.Add(New GLib.Vector3(253, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
            slab.BarLocations.Add(New GLib.Vector3(406, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
        ElseIf SlabDepth = 55 Then
            slab.BarLocations.Add(New GLib.Vector3(150, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
            slab.BarLocations.Add(New GLib.Vector3(320, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
        ElseIf SlabDepth = 60 Then
            slab.BarLocations.Add(New GLib.Vector3(340, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
        ElseIf SlabDepth = 80 Then
            slab.BarLocations.Add(New GLib.Vector3(340, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
        ElseIf SlabDepth = 100 Then
            slab.BarLocations.Add(New GLib.Vector3(255, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
        ElseIf SlabDepth = 210 Then
            slab.BarLocations.Add(New GLib.Vector3(635, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
        ElseIf SlabDepth = 225 Then
            slab.BarLocations.Add(New GLib.Vector3(620, slab.TotalDepth - ProjectManager.Project.ComdeckStructure.Bar.Bar_yr))
        End If
    End Sub

    ''' <summary>
    ''' Defines studs location in function of deck profile
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetStudLocations()

        ' Cleared first so repeated calls don't add duplicates. Each stud stands on the TotalDepth
        ' line at the x of the matching bar in SetBarLocations, and an unknown depth leaves the
        ' list empty.
        slab.StudLocations.Clear()

        If SlabDepth = 46 Then
            slab.StudLocations.Add(New GLib.Vector3(160, slab.TotalDepth))
            slab.StudLocations.Add(New GLib.Vector3(385, slab.TotalDepth))
            slab.StudLocations.Add(New GLib.Vector3(610, slab.TotalDepth))

        ElseIf SlabDepth = 51 Then
            slab.StudLocations.Add(New GLib.Vector3(100, slab.TotalDepth))
            slab.StudLocations.Add(New GLib.Vector3(253, slab.TotalDepth))
            slab.StudLocations.Add(New GLib.Vector3(406, slab.TotalDepth))

        ElseIf SlabDepth = 55 Then
            slab.StudLocations.Add(New GLib.Vector3(150, slab.TotalDepth))
            slab.StudLocations.Add(New GLib.Vector3(320, slab.TotalDepth))

        ElseIf SlabDepth = 60 Then
            slab.StudLocations.Add(New GLib.Vector3(340, slab.TotalDepth))
        ElseIf SlabDepth = 80 Then
            slab.StudLocations.Add(New GLib.Vector3(340, slab.TotalDepth))
        ElseIf SlabDepth = 100 Then
            slab.StudLocations.Add(New GLib.Vector3(255, slab.TotalDepth))
        ElseIf SlabDepth = 210 Then
            slab.StudLocations.Add(New GLib.Vector3(635, slab.TotalDepth))
        ElseIf SlabDepth = 225 Then
            slab.StudLocations.Add(New GLib.Vector3(620, slab.TotalDepth))
        End If
    End Sub

    ''' <summary>
    ''' Sets slab total depth
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTotalDepth()

        ' Clamps the project slab height to a range that depends on the deck, so the drawing stays
        ' in proportion. With SlabDepth 60, a height of 90 becomes 100; with SlabDepth 51, a
        ' height of 320 becomes 300. Depth 55 and unknown depths keep the project value unchanged.
        Dim newSlabDepth As Double = ProjectManager.Project.ComdeckStructure.Concrete.Slab_h

        If SlabDepth = 46 OrElse SlabDepth = 51 Then
            'Alineado con el P-CF50-620+ 38
            If newSlabDepth < 75 Then
                newSlabDepth = 75
            ElseIf newSlabDepth > 300 Then
                newSlabDepth = 300
            End If
        ElseIf SlabDepth = 60 OrElse SlabDepth = 80 Then
            'Alineado con el P-CF60-600 38
            If newSlabDepth < 100 Then
                newSlabDepth = 100
            ElseIf newSlabDepth > 250 Then
                newSlabDepth = 250
            End If

        ElseIf SlabDepth = 100 Then
            'Alineado con el P-CF100-450 38
            If newSlabDepth < 125 Then
                newSlabDepth = 125
            ElseIf newSlabDepth > 300 Then
                newSlabDepth = 300
            End If

            'Alineado con el P-CF210-1200
        ElseIf SlabDepth = 210 OrElse SlabDepth = 225 Then
            If newSlabDepth < 250 Then
                newSlabDepth = 250
            ElseIf newSlabDepth > 330 Then
                newSlabDepth = 330
            End If

        End If

        slab.TotalDepth = newSlabDepth

    End Sub

    ''' <summary>
    ''' Draws borders of slab
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DrawBorders()
        ' Adds five linear dimensions as slab children: the full length; three segments in the
        ' ratio 1/5, 1/2 and the remainder; and a vertical one for the deck depth. It then
        ' repositions the bar and deck captions.
        Dim dimension1 As New SciGDimLinear()
        Me.slab.AddChild(dimension1)
        dimension1.Angle = 0

        dimension1.SetDefinitionPoint(New GLib.Vector3(0, -50), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension1.SetExtensionPoint1(New GLib.Vector3(0, 0), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension1.SetExtensionPoint2(New GLib.Vector3(Me.slab.SlabLength, 0), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension1.DimText = Me.slab.SlabLength & " mm"
        dimension1.Update(True)

        'Segmento 2
        Dim dimension2 As New SciGDimLinear()
        Me.slab.AddChild(dimension2)
        dimension2.Angle = 0

        dimension2.SetDefinitionPoint(New GLib.Vector3(0, -30), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension2.SetExtensionPoint1(New GLib.Vector3(0, 0), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension2.SetExtensionPoint2(New GLib.Vector3(Me.slab.SlabLength / 5, 0), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension2.DimText = Me.slab.SlabLength / 5 & " mm"
        dimension2.Update(True)

        'Segmento 3
        Dim dimension3 As New SciGDimLinear()
        Me.slab.AddChild(dimension3)
        dimension3.Angle = 0

        dimension3.SetDefinitionPoint(New GLib.Vector3(0, -30), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension3.SetExtensionPoint1(New GLib.Vector3(Me.slab.SlabLength / 5, 0), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension3.SetExtensionPoint2(New GLib.Vector3(Me.slab.SlabLength / 5 + Me.slab.SlabLength / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension3.DimText = Me.slab.SlabLength / 2 & " mm"
        dimension3.Update(True)

        'Segmento 4
        Dim dimension4 As New SciGDimLinear()
        Me.slab.AddChild(dimension4)
        dimension4.Angle = 0

        dimension4.SetDefinitionPoint(New GLib.Vector3(0, -30), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension4.SetExtensionPoint1(New GLib.Vector3(Me.slab.SlabLength / 5 + (Me.slab.SlabLength / 2), 0), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension4.SetExtensionPoint2(New GLib.Vector3(Me.slab.SlabLength, 0), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        ' Last segment is whatever the first two leave: with a length of 600, the segments are
        ' 120, 300 and 180.
        dimension4.DimText = Me.slab.SlabLength - (Me.slab.SlabLength / 5 + (Me.slab.SlabLength / 2)) & " mm"
        dimension4.Update(True)

        'Segmento 5
        Dim dimension5 As New SciGDimLinear()
        Me.slab.AddChild(dimension5)
        ' Vertical dimension spans from TotalDepth - SlabDepth to TotalDepth, the deck depth below
        ' the concrete.
        dimension5.Angle = Math.PI / 2

        dimension5.SetDefinitionPoint(New GLib.Vector3(-20, 10), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension5.SetExtensionPoint1(New GLib.Vector3(0, Me.slab.TotalDepth - SlabDepth), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension5.SetExtensionPoint2(New GLib.Vector3(0, Me.slab.TotalDepth), GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        dimension5.DimText = SlabDepth & " mm"
        dimension5.Update(True)

        'Handle Bar Text Position
        Me.barAxisTxt.SetCenter(320, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        Me.deckTxt.SetCenter(0, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)

    End Sub

    ''' <summary>
    ''' Get an SciGPath from .dxf file
    ''' </summary>
    ''' <param name="stream"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPathFromDxfFile(ByVal stream As IO.Stream) As GraphicsPath

        Dim l As New DxfDocument()

        ' Load the file

        l = DxfDocument.Load(stream)

        ' Extracts the .dxf information with this iterators
        Dim i, n As Integer

        ' i = iterator
        ' n = count of entities
        ' Valid for Lines, Arcs and ...

        'COMPLETE PATH
        Dim path As New Drawing2D.GraphicsPath()

        Dim Actual_Path As New Drawing2D.GraphicsPath()

        ' ... Lines ...
        n = l.Lines.Count - 1
        For i = 0 To n
            ' Exact type match, so only entities whose runtime type is exactly Line are taken.
            If l.Lines(i).[GetType]() Is GetType(netDxf.Entities.Line) Then
                Dim curL As netDxf.Entities.Line = DirectCast(l.Lines(i), netDxf.Entities.Line)
                Actual_Path = New Drawing2D.GraphicsPath()

                Actual_Path.AddLine(CSng(curL.StartPoint.X), _
                                    -CSng(curL.StartPoint.Y), _
                                    CSng(curL.EndPoint.X), _
                                    -CSng(curL.EndPoint.Y))
                ' Passing False keeps each segment separate instead of joining it to the previous
                ' figure.
                path.AddPath(Actual_Path, False)

            End If
        Next

        ' ... Arcs ...
        n = l.Arcs.Count - 1
        For i = 0 To n
            If l.Arcs(i).[GetType]() Is GetType(netDxf.Entities.Arc) Then
                Dim curL As netDxf.Entities.Arc = DirectCast(l.Arcs(i), netDxf.Entities.Arc)
                Actual_Path = New Drawing2D.GraphicsPath()

                ' Bounding square of the arc circle. Its top edge is Center.Y + Radius in DXF
                ' terms, negated below to become the top in GDI+ coordinates.
                Dim fx As Single = CSng(curL.Center.X - curL.Radius)
                Dim fy As Single = CSng(curL.Center.Y + curL.Radius)
                Dim multr As Single = CSng(curL.Radius) * 2
                ' Mirroring Y reverses the angle direction, so the start becomes 360 - StartAngle
                ' and the sweep is negated. A start of 270 and an end of 30 give a sweep of -240,
                ' wrapped to 120.
                Dim startAng As Double = 360 - curL.StartAngle
                Dim sweepAng As Double = curL.EndAngle - curL.StartAngle
                If sweepAng < 0 Then
                    sweepAng = sweepAng + 360
                End If
                Actual_Path.AddArc(fx, -fy, multr, multr, CSng(startAng), CSng(-sweepAng))

                path.AddPath(Actual_Path, False)
            End If
        Next


        Return path

    End Function

    Private Sub AddEvents()

        ' Removing the handler before combining it keeps exactly one subscription, even though
        ' showGraph calls this every time.
        DrawingCanvas.InputEventManager.Click = CType([Delegate].Combine([Delegate].Remove(DrawingCanvas.InputEventManager.Click, New GLib.GDrawing.ClickDelegate(AddressOf OnCanvasClick)), New GLib.GDrawing.ClickDelegate(AddressOf OnCanvasClick)), GLib.GDrawing.ClickDelegate)
        DrawingCanvas.InputEventManager.MouseMove = CType([Delegate].Combine([Delegate].Remove(DrawingCanvas.InputEventManager.MouseMove, New GLib.GDrawing.MouseMoveDelegate(AddressOf OnCanvasMouseMove)), New GLib.GDrawing.MouseMoveDelegate(AddressOf OnCanvasMouseMove)), GLib.GDrawing.MouseMoveDelegate)
        DrawingCanvas.InputEventManager.MouseLeave = CType([Delegate].Combine([Delegate].Remove(DrawingCanvas.InputEventManager.MouseLeave, New GLib.GDrawing.MouseLeaveDelegate(AddressOf onCanvasMouseLeave)), New GLib.GDrawing.MouseLeaveDelegate(AddressOf onCanvasMouseLeave)), GLib.GDrawing.MouseLeaveDelegate)

    End Sub

    ''' <summary>
    ''' Hover highlight: mesh, stud and bar children of the slab turn red, as do the two clickable
    ''' captions, and the cursor becomes a hand. Other elements are left unchanged.
    ''' </summary>
    Private Sub OnCanvasMouseMove(ByVal sender As Object, ByVal e As GInputEventArgs)

        Dim element = e.PickedElement

        If element Is Nothing Then
            Return
        End If

        If e.PickedElement Is Me.slab Then

            ' Type checks use Or, not OrElse, so all three comparisons run; the result is the same
            ' either way.
            If Me.slab.SelectedChildElement.[GetType]() Is GetType(SciGDeckSlab.GMesh) Or Me.slab.SelectedChildElement.[GetType]() Is GetType(SciGStud) Or Me.slab.SelectedChildElement.[GetType]() Is GetType(SciGDeckSlab.SciGSlabBar) Then

                Me.slab.SelectedChildElement.Brush = Brushes.Red
                Me.slab.SelectedChildElement.Pen = Pens.Red
                Me.Cursor = Cursors.Hand

            End If

        ElseIf e.PickedElement Is barAxisTxt Or e.PickedElement Is meshCoverTxt Then

            DirectCast(element, GLib.GDrawing.GElement.GText).TextBrush = Brushes.Red

            Me.Cursor = Cursors.Hand

        End If

    End Sub

    ''' <summary>
    ''' Restores black on whatever the hover handler turned red. The arrow cursor is restored only
    ''' when some element is picked, because the early return skips the last line.
    ''' </summary>
    Private Sub onCanvasMouseLeave(ByVal sender As Object, ByVal e As GInputEventArgs)

        Dim element = e.PickedElement
        If element Is Nothing Then
            Return
        End If

        If e.PickedElement Is Me.slab Then

            If Me.slab.SelectedChildElement.[GetType]() Is GetType(SciGDeckSlab.GMesh) Or Me.slab.SelectedChildElement.[GetType]() Is GetType(SciGStud) Or Me.slab.SelectedChildElement.[GetType]() Is GetType(SciGDeckSlab.SciGSlabBar) Then

                Me.slab.SelectedChildElement.Brush = Brushes.Black
                Me.slab.SelectedChildElement.Pen = Pens.Black

            End If
        ElseIf e.PickedElement Is barAxisTxt Or e.PickedElement Is meshCoverTxt Then

            DirectCast(element, GLib.GDrawing.GElement.GText).TextBrush = Brushes.Black

        End If

        Me.Cursor = Cursors.Arrow

    End Sub

    ''' <summary>
    ''' Maps the clicked element to a SetFocus key: "barAxis", "meshCover", "mesh", "stud" or "bar".
    ''' A click on the deck profile raises nothing.
    ''' </summary>
    Private Sub OnCanvasClick(ByVal sender As Object, ByVal e As GInputEventArgs)

        If e.PickedElement Is Nothing Then
            Return
        End If

        If e.PickedElement Is barAxisTxt Then

            RaiseEvent SetFocus("barAxis")

        ElseIf e.PickedElement Is meshCoverTxt Then

            RaiseEvent SetFocus("meshCover")

        ElseIf e.PickedElement Is slab Then

            Dim clickedElement = Me.slab.SelectedChildElement

            If clickedElement.[GetType]() Is GetType(SciGDeckProfile) Then

            ElseIf clickedElement.[GetType]() Is GetType(SciGDeckSlab.GMesh) Then

                RaiseEvent SetFocus("mesh")

            ElseIf clickedElement.[GetType]() Is GetType(SciGStud) Then

                RaiseEvent SetFocus("stud")
            ElseIf clickedElement.[GetType]() Is GetType(SciGDeckSlab.SciGSlabBar) Then

                RaiseEvent SetFocus("bar")

            End If

        End If

        Me.Cursor = Cursors.Hand

    End Sub

    Private Sub ResetColor()
        Me.barAxisTxt.Brush = Brushes.White
        Me.meshCoverTxt.Brush = Brushes.White

        If Me.slab.SelectedChildElement IsNot Nothing Then
            Me.slab.SelectedChildElement.Pen = Pens.Black

        End If

    End Sub

#Region " Event declarations "

    ''' <summary>
    ''' Raised with a property key so the host can move focus to the matching input.
    ''' </summary>
    Public Event SetFocus(ByVal propName As String)

#End Region

#Region " Set Thickness methods "
    ''' <summary>
    ''' Maps four sheet thicknesses to wider pen widths for visibility (0.9 becomes 2, 1.2 becomes
    ''' 3.1). Any other thickness is used as the width itself. The comparisons are exact Double
    ''' equality.
    ''' </summary>
    Private Sub setThickness()

        Dim val As Double = ProjectManager.Project.ComdeckStructure.Sheeting.Thickness
        If val = 0.9 Then
            val = 2
        ElseIf val = 1 Then
            val = 2.8
        ElseIf val = 1.2 Then
            val = 3.1
        ElseIf val = 1.25 Then
            val = 3
        End If

        ' Deck outline, slab outline and top line share one width, so the whole section is drawn
        ' at a single stroke weight.
        Me.slab.Deck.Pen = New Pen(Color.Black, CType(val, Single))
        Me.slab.Pen = New Pen(Color.Black, CType(val, Single))
        Me.slab.TopSlabLine.Pen = New Pen(Color.Black, CType(val, Single))
    End Sub
#End Region

#Region " Font size "
    ''' <summary>
    ''' Picks one font size for all three captions by deck depth: 12 for 51 and 100, 17 for 46, 30
    ''' for 210 and 225, and 14 otherwise. Larger decks get larger text so it stays readable after
    ''' zoom-to-fit.
    ''' </summary>
    Private Sub SetFontSize()
        Dim positionAux = 100 + (meshCoverTxt.Width / 2)
        If SlabDepth = 51 Or SlabDepth = 100 Then
            Me.meshCoverTxt.Font = New Font(Me.meshCoverTxt.Font.FontFamily, 12)
            Me.barAxisTxt.Font = New Font(Me.barAxisTxt.Font.FontFamily, 12)
            Me.deckTxt.Font = New Font(Me.deckTxt.Font.FontFamily, 12)

        ElseIf SlabDepth = 46 Then
            Me.meshCoverTxt.Font = New Font(Me.meshCoverTxt.Font.FontFamily, 17)
            Me.barAxisTxt.Font = New Font(Me.barAxisTxt.Font.FontFamily, 17)
            Me.deckTxt.Font = New Font(Me.deckTxt.Font.FontFamily, 17)

        ElseIf SlabDepth = 225 Or SlabDepth = 210 Then
            Me.meshCoverTxt.Font = New Font(Me.meshCoverTxt.Font.FontFamily, 30)
            Me.barAxisTxt.Font = New Font(Me.barAxisTxt.Font.FontFamily, 30)
            Me.deckTxt.Font = New Font(Me.deckTxt.Font.FontFamily, 30)

        Else
            Me.meshCoverTxt.Font = New Font(Me.meshCoverTxt.Font.FontFamily, 14)
            Me.barAxisTxt.Font = New Font(Me.barAxisTxt.Font.FontFamily, 14)
            Me.deckTxt.Font = New Font(Me.deckTxt.Font.FontFamily, 14)
        End If

        ''Call this again just in case the size reduced
        Me.meshCoverTxt.SetCenter(100 + (meshCoverTxt.Width / 2), 50, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
        Me.deckTxt.SetCenter(deckTxt.Width / 2, 100 + Me.slab.TotalDepth, GLib.GDrawing.GElement.GCoordinateSystem.FromControl)
    End Sub
#End Region

End Class
