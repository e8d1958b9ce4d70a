' Stand-in for the Infragistics UltraWinStatusBar, which can't be had here: a StatusStrip showing one
' label per panel, found by key.
Imports Infragistics.Shared

Namespace Infragistics.Win.UltraWinStatusBar
    Public Enum PanelSizingMode
        [Default]
        Spring
    End Enum

    Public Enum ViewStyle
        [Default]
        WindowsXP
    End Enum

    Public Class UltraStatusPanel
        Friend ReadOnly Label As New ToolStripStatusLabel() With {.TextAlign = ContentAlignment.MiddleLeft}
        Private sizing As PanelSizingMode

        Public Property Key As String
        Public Property WrapText As DefaultableBoolean

        Public Property Text As String
            Get
                Return Label.Text
            End Get
            Set(value As String)
                Label.Text = value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return Label.Width
            End Get
            Set(value As Integer)
                Label.AutoSize = False
                Label.Width = value
            End Set
        End Property

        Public Property SizingMode As PanelSizingMode
            Get
                Return sizing
            End Get
            Set(value As PanelSizingMode)
                sizing = value
                Label.Spring = value = PanelSizingMode.Spring
            End Set
        End Property

        Public Property AccessibleName As String
            Get
                Return Label.AccessibleName
            End Get
            Set(value As String)
                Label.AccessibleName = value
            End Set
        End Property
    End Class

    Public Class UltraStatusBar
        Inherits StatusStrip
        Implements ISupportInitialize
        Private app As Appearance

        Public Sub New()
            Panels = New KeyedList(Of UltraStatusPanel)(Function(p) p.Key, AddressOf SyncPanels)
            app = Attach(Nothing, Nothing, Me)
        End Sub

        Public ReadOnly Property Panels As KeyedList(Of UltraStatusPanel)
        ''' <summary>
        ''' InterPanelSpacing, like a panel's WrapText, is stored and never read here, whereas
        ''' Infragistics spaces the panels apart and can wrap panel text.
        ''' </summary>
        Public Property InterPanelSpacing As Integer
        Public Property UseAppStyling As Boolean = True
        Public Property ViewStyle As ViewStyle

        Public Property Appearance As Appearance
            Get
                Return app
            End Get
            Set(value As Appearance)
                app = Attach(app, value, Me)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub SyncPanels()
            Items.Clear()
            For Each p In Panels
                Items.Add(p.Label)
            Next
        End Sub
    End Class
End Namespace
