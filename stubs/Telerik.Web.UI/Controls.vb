' Stand-in for Telerik's menu, combo box, AJAX and code block controls: only what the page uses. The AJAX
' controls make full postbacks, not partial updates.
Namespace Telerik.Web.UI

    ' Keeps the attributes that set client-side behaviour this stand-in does not have.
    Public Class AttributeHolder
        Implements IAttributeAccessor
        Private ReadOnly attributes As New Dictionary(Of String, String)

        Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
            Return attributes(key)
        End Function

        Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
            attributes(key) = value
        End Sub
    End Class

    Friend Module ClientScript
        ' Raises a control's client event, named by the page, with an item; False when the handler cancelled it.
        Friend Const Source As String = "
function radClientEvent(handler, sender, item) {
    var cancel = false;
    if (handler) window[handler](sender, { get_item: function () { return item; }, set_cancel: function (c) { cancel = c; } });
    return !cancel;
}
function radMenuItem(link) {
    var group = link.parentNode.getElementsByTagName('ul')[0];
    return {
        get_text: function () { return link.getAttribute('data-text'); },
        get_value: function () { return link.getAttribute('data-value'); },
        close: function () { if (group) group.style.display = 'none'; }
    };
}
function radMenuItemClicking(link, handler) {
    var group = link.parentNode.getElementsByTagName('ul')[0];
    if (group) { group.style.display = group.style.display ? '' : 'none'; return false; }
    var menu = { findItemByValue: function (value) {
        var links = link.closest('div').getElementsByTagName('a');
        for (var i = 0; i < links.length; i++) if (links[i].getAttribute('data-value') == value) return radMenuItem(links[i]);
    } };
    return radClientEvent(handler, menu, radMenuItem(link));
}
function radComboBoxChanging(box, handler) {
    var option = box.options[box.selectedIndex];
    if (radClientEvent(handler, box, { get_text: function () { return option.text; }, get_value: function () { return option.value; } })) return true;
    box.selectedIndex = box.getAttribute('data-index');
    return false;
}"

        Friend Sub Register(control As Control)
            control.Page.ClientScript.RegisterClientScriptBlock(GetType(ClientScript), "RadControls", Source, True)
        End Sub
    End Module

    <ParseChildren(True)>
    Public Class RadMenu
        Inherits WebControl
        Implements IPostBackEventHandler

        Public Event ItemClick(sender As Object, e As RadMenuEventArgs)
        Public Property OnClientItemClicking As String
        Public ReadOnly Property Items As New List(Of RadMenuItem)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Private Function AllItems() As List(Of RadMenuItem)
            Dim all As New List(Of RadMenuItem)
            Dim stack As New Stack(Of RadMenuItem)(Enumerable.Reverse(Items))
            Do While stack.Count > 0
                Dim item = stack.Pop()
                all.Add(item)
                For Each child In Enumerable.Reverse(item.Items)
                    stack.Push(child)
                Next
            Loop
            Return all
        End Function

        ' The items' values, set on the server, come back on a postback.
        Protected Overrides Function SaveViewState() As Object
            Return New Pair(MyBase.SaveViewState(), AllItems().Select(Function(i) i.Value).ToArray())
        End Function

        Protected Overrides Sub LoadViewState(state As Object)
            MyBase.LoadViewState(state.First)
            Dim items = AllItems()
            For i = 0 To items.Count - 1
                items(i).Value = state.Second(i)
            Next
        End Sub

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            RaiseEvent ItemClick(Me, New RadMenuEventArgs With {.Item = AllItems()(CInt(eventArgument))})
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Register(Me)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            RenderGroup(writer, Items, AllItems())
        End Sub

        Private Sub RenderGroup(writer As HtmlTextWriter, group As List(Of RadMenuItem), all As List(Of RadMenuItem))
            If group IsNot Items Then writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
            writer.RenderBeginTag(HtmlTextWriterTag.Ul)
            For Each item In group
                writer.RenderBeginTag(HtmlTextWriterTag.Li)
                writer.AddAttribute(HtmlTextWriterAttribute.Href, "#")
                writer.AddAttribute("data-text", item.Text)
                writer.AddAttribute("data-value", item.Value)
                If IsEnabled Then writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "if (radMenuItemClicking(this, '" & OnClientItemClicking & "')) " & If(item.PostBack, Page.ClientScript.GetPostBackEventReference(Me, all.IndexOf(item)), "") & "; return false;")
                writer.RenderBeginTag(HtmlTextWriterTag.A)
                If item.ImageUrl <> "" Then
                    writer.AddAttribute(HtmlTextWriterAttribute.Src, ResolveClientUrl(item.ImageUrl))
                    writer.RenderBeginTag(HtmlTextWriterTag.Img)
                    writer.RenderEndTag()
                End If
                writer.WriteEncodedText(item.Text)
                writer.RenderEndTag()
                If item.Items.Count > 0 Then RenderGroup(writer, item.Items, all)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub
    End Class

    Public Class RadMenuItem
        Inherits AttributeHolder
        Public Property Text As String
        Public Property Value As String
        Public Property ImageUrl As String
        Public Property PostBack As Boolean = True
        Public ReadOnly Property Items As New List(Of RadMenuItem)
    End Class

    Public Class RadMenuEventArgs
        Inherits EventArgs
        Public Property Item As RadMenuItem
    End Class

    <ParseChildren(True)>
    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)
        Public Property AutoPostBack As Boolean
        Public Property OnClientSelectedIndexChanging As String
        Public ReadOnly Property Items As New List(Of RadComboBoxItem)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Select)
        End Sub

        Public Property SelectedIndex As Integer
            Get
                Return If(ViewState("SelectedIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("SelectedIndex") = value
            End Set
        End Property

        ' Setting a value that no item has selects the first item.
        Public Property SelectedValue As String
            Get
                Return Items(SelectedIndex).Value
            End Get
            Set(value As String)
                SelectedIndex = Math.Max(0, Items.FindIndex(Function(i) i.Value = value))
            End Set
        End Property

        Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim before = SelectedIndex
            SelectedValue = postCollection(postDataKey)
            Return SelectedIndex <> before
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs)
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Register(Me)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute("data-index", CStr(SelectedIndex))
            If Not IsEnabled Then writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
            writer.AddAttribute("onchange", "if (radComboBoxChanging(this, '" & OnClientSelectedIndexChanging & "')) " & If(AutoPostBack, Page.ClientScript.GetPostBackEventReference(Me, ""), ""))
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For i = 0 To Items.Count - 1
                writer.AddAttribute(HtmlTextWriterAttribute.Value, Items(i).Value)
                If i = SelectedIndex Then writer.AddAttribute(HtmlTextWriterAttribute.Selected, "selected")
                writer.RenderBeginTag(HtmlTextWriterTag.Option)
                writer.WriteEncodedText(Items(i).Text)
                writer.RenderEndTag()
            Next
        End Sub
    End Class

    Public Class RadComboBoxItem
        Inherits AttributeHolder
        Public Property Text As String
        Public Property Value As String
        ''' <summary>
        ''' ImageUrl is stored but never rendered, since each item becomes a plain option element;
        ''' Telerik's RadComboBox shows an item's image beside its text.
        ''' </summary>
        Public Property ImageUrl As String
    End Class

    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    <ParseChildren(True)>
    Public Class RadAjaxManager
        Inherits Control
        ''' <summary>
        ''' AsyncPostBackTimeout and AjaxSettings are kept, but nothing here reads them; Telerik's
        ''' RadAjaxManager uses the settings to refresh only the listed controls when the named
        ''' control posts back.
        ''' </summary>
        Public Property AsyncPostBackTimeout As Integer
        Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
        Public Property UpdatePanelRenderMode As String
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    ' Renders its contents, code blocks included.
    Public Class RadCodeBlock
        Inherits Control
    End Class

End Namespace

Namespace Telerik.Web
    Public NotInheritable Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class
End Namespace
