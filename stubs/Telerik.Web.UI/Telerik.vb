' Stand-in for the Telerik.Web.UI controls that the upgrade page uses: only the types and members
' that it calls. It renders plain HTML and does no AJAX, so each button click is a full postback.

Imports System.Collections.ObjectModel

Namespace Telerik.Web.UI

    ''' <summary>A container for markup with code blocks; it renders its children.</summary>
    Public Class RadCodeBlock
        Inherits Control
    End Class

    ''' <summary>The framework's script manager, whose startup-script rules it keeps.</summary>
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    ''' <summary>Holds the page's AJAX settings; it renders nothing.</summary>
    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property AjaxSettings As New AjaxSettingsCollection()
        Public ReadOnly Property ClientEvents As New AjaxClientEvents()

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New AjaxUpdatedControlsCollection()
    End Class

    Public Class AjaxSettingsCollection
        Inherits Collection(Of AjaxSetting)
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
    End Class

    Public Class AjaxUpdatedControlsCollection
        Inherits Collection(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxClientEvents
    End Class

    Public Enum TabStripOrientation
        HorizontalTop
        HorizontalBottom
        VerticalLeft
        VerticalRight
    End Enum

    Public Class RadTab
        Inherits Control
        Public Property Text As String
    End Class

    Public Class RadTabCollection
        Inherits Collection(Of RadTab)
    End Class

    ''' <summary>Renders its tabs' text.</summary>
    Public Class RadTabStrip
        Inherits WebControl

        Public Property Orientation As TabStripOrientation
        Public Property SelectedIndex As Integer
        Public Property MultiPageID As String
        Public Property Skin As String
        Public Property CausesValidation As Boolean
        Public ReadOnly Property Tabs As New RadTabCollection()

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For Each tab As RadTab In Tabs
                writer.RenderBeginTag(HtmlTextWriterTag.Span)
                writer.WriteEncodedText(tab.Text)
                writer.RenderEndTag()
            Next
        End Sub
    End Class

    ''' <summary>Renders only its selected page view.</summary>
    Public Class RadMultiPage
        Inherits WebControl

        Public Property SelectedIndex As Integer

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            Dim index As Integer = 0
            For Each child As Control In Controls
                If TypeOf child Is RadPageView Then
                    If index = SelectedIndex Then child.RenderControl(writer)
                    index += 1
                End If
            Next
        End Sub
    End Class

    ''' <summary>A page of a multipage; it renders its children in a div.</summary>
    Public Class RadPageView
        Inherits WebControl

        Public Property Selected As Boolean

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property
    End Class

End Namespace
