' Stand-in for Telerik.Web.UI: the members that folders.aspx calls, on ASP.NET's controls.

Public Class RadScriptManager
    Inherits ScriptManager
End Class

Public Class RadAjaxManager
    Inherits Control
End Class

''' <summary>
''' This panel is a plain Panel, so its content is refreshed by full postbacks rather than by the
''' AJAX requests Telerik's panel makes.
''' </summary>
Public Class RadAjaxPanel
    Inherits Panel
End Class

Public Class RadCodeBlock
    Inherits Control
End Class

Public Class GridNeedDataSourceEventArgs
    Inherits EventArgs
End Class

Public Class GridCommandEventArgs
    Inherits CommandEventArgs

    Public Sub New(e As CommandEventArgs)
        MyBase.New(e)
    End Sub
End Class

Public Class GridBoundColumn
    Inherits BoundField
    Public Property UniqueName As String
End Class

Public Class GridTemplateColumn
    Inherits TemplateField
    Public Property UniqueName As String
    Public Property DataField As String
End Class

Public Class GridFilterMenu
    Public Shared ReadOnly Functions As String() = ("NoFilter Contains DoesNotContain StartsWith EndsWith EqualTo NotEqualTo GreaterThan " &
        "LessThan GreaterThanOrEqualTo LessThanOrEqualTo Between NotBetween IsEmpty NotIsEmpty IsNull NotIsNull").Split(" "c)
    Public ReadOnly Property Items As New List(Of RadMenuItem)(Functions.Select(Function(name) New RadMenuItem With {.Text = name}))
End Class

Public Class RadGrid
    Inherits GridView

    Public Event NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs)
    Public Event ItemCommand(sender As Object, e As GridCommandEventArgs)
    Public Property AllowFilteringByColumn As Boolean
    Public ReadOnly Property FilterMenu As New GridFilterMenu

    Public Sub New()
        ShowHeaderWhenEmpty = True
    End Sub

    ''' <summary>
    ''' This property returns the grid itself, so its members are the grid's own. In Telerik it
    ''' returns a separate GridTableView.
    ''' </summary>
    Public ReadOnly Property MasterTableView As RadGrid
        Get
            Return Me
        End Get
    End Property

    Public Function GetColumn(uniqueName As String) As DataControlField
        Return Columns.Cast(Of Object).First(Function(column) column.UniqueName = uniqueName)
    End Function

    Public Property CurrentPageIndex As Integer
        Get
            Return PageIndex
        End Get
        Set(value As Integer)
            PageIndex = value
        End Set
    End Property

    Public Sub Rebind()
        RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
        Dim rows As DataTable = DataSource.Clone()
        For Each row As DataRow In DataSource.Rows
            If Enumerable.Range(0, Columns.Count).All(Function(i) Keep(row, i)) Then rows.ImportRow(row)
        Next
        DataSource = rows
        DataBind()
    End Sub

    Private Function Keep(row As DataRow, i As Integer) As Boolean
        Dim filter As String() = ViewState("f" & i)
        If filter Is Nothing Then Return True
        Dim value As String = row(CObj(Columns(i)).DataField).ToString(), text As String = filter(1)
        Dim order As Integer = If(IsNumeric(value) And IsNumeric(text), Val(value).CompareTo(Val(text)), String.CompareOrdinal(value, text))
        ' Only Contains through LessThanOrEqualTo have an entry here. Between and the functions
        ' after it, which Telerik applies, have none in this stub.
        Return {value.Contains(text), Not value.Contains(text), value.StartsWith(text), value.EndsWith(text),
                order = 0, order <> 0, order > 0, order < 0, order >= 0, order <= 0}(Array.IndexOf(GridFilterMenu.Functions, filter(0)) - 1)
    End Function

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        If Not Page.IsPostBack Then Rebind()
    End Sub

    Protected Overrides Sub OnPageIndexChanging(e As GridViewPageEventArgs)
        PageIndex = e.NewPageIndex
        Rebind()
    End Sub

    Protected Overrides Sub OnRowCommand(e As GridViewCommandEventArgs)
        RaiseEvent ItemCommand(Me, New GridCommandEventArgs(e))
    End Sub

    Protected Overrides Sub OnRowCreated(e As GridViewRowEventArgs)
        For i = 0 To Columns.Count - 1
            If AllowFilteringByColumn And e.Row.RowType = DataControlRowType.Header AndAlso CObj(Columns(i)).DataField <> "" Then
                Dim filter As String() = If(ViewState("f" & i), {"NoFilter", ""})
                Dim list As New DropDownList With {.ID = "f" & i, .AutoPostBack = True}
                For Each item In FilterMenu.Items
                    list.Items.Add(item.Text)
                Next
                list.SelectedValue = filter(0)
                AddHandler list.SelectedIndexChanged, AddressOf ApplyFilter
                With e.Row.Cells(i).Controls
                    .Add(New LiteralControl(Columns(i).HeaderText & "<br />"))
                    .Add(New TextBox With {.ID = "t" & i, .Text = filter(1)})
                    .Add(list)
                End With
            End If
        Next
        MyBase.OnRowCreated(e)
    End Sub

    Private Sub ApplyFilter(sender As Object, e As EventArgs)
        Dim i As String = sender.ID.Substring(1)
        ViewState("f" & i) = If(sender.SelectedValue = "NoFilter", Nothing, New String() {sender.SelectedValue, sender.Parent.FindControl("t" & i).Text})
        PageIndex = 0
        Rebind()
    End Sub
End Class

Public Class RadMenuItem
    Inherits HyperLink

    Public Property Value As String
        Get
            Return ViewState("Value")
        End Get
        Set(value As String)
            ViewState("Value") = value
        End Set
    End Property

    Protected Overrides Sub OnPreRender(e As EventArgs)
        If NavigateUrl = "" Then NavigateUrl = Page.ClientScript.GetPostBackClientHyperlink(Parent, Parent.Controls.IndexOf(Me))
        MyBase.OnPreRender(e)
    End Sub
End Class

Public Class RadMenuEventArgs
    Inherits EventArgs
    Public Property Item As RadMenuItem
End Class

<ParseChildren(True)>
Public Class RadMenu
    Inherits Control
    Implements IPostBackEventHandler

    Public Event ItemClick(sender As Object, e As RadMenuEventArgs)

    Public ReadOnly Property Items As ControlCollection
        Get
            Return Controls
        End Get
    End Property

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent ItemClick(Me, New RadMenuEventArgs With {.Item = Controls(eventArgument)})
    End Sub
End Class

Public Class RadComboBoxItem
    Public Property Text As String
    Public Property Value As String
End Class

Public Class RadComboBoxSelectedIndexChangedEventArgs
    Inherits EventArgs
End Class

<ParseChildren(True)>
Public Class RadComboBox
    Inherits WebControl
    Implements INamingContainer

    Private ReadOnly list As New DropDownList With {.ID = "Input"}
    Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)
    Public Property AutoPostBack As Boolean
    Public ReadOnly Property Items As New List(Of RadComboBoxItem)

    Public Property SelectedValue As String
        Get
            Return list.SelectedValue
        End Get
        Set(value As String)
            list.SelectedValue = value
        End Set
    End Property

    ''' <summary>
    ''' Items are copied into the drop-down only during init, so items added later are not shown,
    ''' unlike in Telerik's combo box.
    ''' </summary>
    Protected Overrides Sub OnInit(e As EventArgs)
        list.AutoPostBack = AutoPostBack
        For Each item In Items
            list.Items.Add(New ListItem(item.Text, item.Value))
        Next
        Controls.Add(list)
        AddHandler list.SelectedIndexChanged, Sub() RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs)
        MyBase.OnInit(e)
    End Sub
End Class
