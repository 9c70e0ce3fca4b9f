' Stand-in for the Janus Windows Forms suite (Janus.Windows.UI), which no registry serves here:
' the styles the designers name, and UITab / UITabPage built on the standard Panel.
Namespace UI
    ''' <summary>Accepted and kept; the standard controls draw in their own style.</summary>
    Public Enum VisualStyle
        Standard
        Office2003
    End Enum

    Public Enum BackgroundStyle
        [Default]
        Office2003
    End Enum

    Public Enum StringAlignment
        Near
        Center
        Far
    End Enum
End Namespace

Namespace UI.Tab
    Public Enum TabVisualStyle
        Standard
        Office2003
    End Enum

    Public Class UITabPage
        Inherits Panel
    End Class

    ''' <summary>
    ''' Holds its pages, each filling the control, and draws no tab strip: the one form using it
    ''' sets ShowTabs = False.
    ''' </summary>
    Public Class UITab
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize

        Public Property ShowTabs As Boolean = True
        Public Property VisualStyle As TabVisualStyle
        Public ReadOnly Property TabPages As New List(Of UITabPage)

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            For Each Page As UITabPage In TabPages
                Page.Dock = DockStyle.Fill
            Next
        End Sub
    End Class
End Namespace
