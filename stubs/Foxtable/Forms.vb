' Stands in for the host runtime's forms: each form of Project.xml built from System.Windows.Forms controls,
' laid out in a flow in the order the file lists them, with its events bound to the project's handlers.
Namespace Foxtable

    Public Class FormEventArgs
        Inherits EventArgs
        Public ReadOnly Form As Form

        Public Sub New(form As Form)
            Me.Form = form
        End Sub
    End Class

    Public Class ControlEventArgs
        Inherits FormEventArgs
        Public ReadOnly Sender As Object

        Public Sub New(form As Form, sender As Object)
            MyBase.New(form)
            Me.Sender = sender
        End Sub
    End Class

    Public Class TreeViewEventArgs
        Inherits FormEventArgs
        Public ReadOnly Node As WinForm.TreeNode

        Public Sub New(form As Form, node As WinForm.TreeNode)
            MyBase.New(form)
            Me.Node = node
        End Sub
    End Class

    Public Class Form
        Public ReadOnly Name As String
        Public Window As SWF.Form
        Public DropDownBox As WinForm.DropBox
        Private ReadOnly Def As Xml.XmlElement
        Private ReadOnly Items As New Dictionary(Of String, SWF.Control)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(def As Xml.XmlElement)
            Me.Def = def
            Name = def.GetAttribute("Name")
        End Sub

        Public ReadOnly Property Opened As Boolean
            Get
                Return Window IsNot Nothing
            End Get
        End Property

        Public Property Text As String
            Get
                Return Window.Text
            End Get
            Set(value As String)
                Window.Text = value
            End Set
        End Property

        Public ReadOnly Property Controls(name As String) As Object
            Get
                Return Items(name)
            End Get
        End Property

        Public Sub Close()
            If Opened Then Window.Close()
        End Sub

        Private Sub Raise(attribute As String, args As FormEventArgs)
            If Def.GetAttribute(attribute) <> "" Then Invoke(Def.GetAttribute(attribute), args)
        End Sub

        Public Sub Open()
            If Opened Then
                Window.Activate()
                Return
            End If
            ' Every window opens at a fixed 900 by 600 in this stub, whereas a form in the host
            ' opens at the size it was designed with.
            Window = New SWF.Form With {.Text = Def.GetAttribute("Text"), .Width = 900, .Height = 600}
            Dim panel As New SWF.FlowLayoutPanel With {.Dock = SWF.DockStyle.Fill, .AutoScroll = True}
            Window.Controls.Add(panel)
            Items.Clear()
            Dim grids As New List(Of Table)
            Dim late As New List(Of Action)
            For Each el As Xml.XmlElement In Def.ChildNodes.OfType(Of Xml.XmlElement)
                Dim c As SWF.Control = Nothing
                Dim caption = el.GetAttribute("Caption")
                Dim bind = el.GetAttribute("Bind")
                If caption = "" Then caption = bind.Substring(bind.LastIndexOf("."c) + 1)
                Dim handler = el.GetAttribute("Click") & el.GetAttribute("ValueChanged") & el.GetAttribute("AfterSelect")
                Select Case el.Name
                    Case "Label" : c = New SWF.Label With {.AutoSize = True, .Text = caption}
                    Case "TextBox" : c = New WinForm.TextBox
                    Case "NumericComboBox" : c = New WinForm.NumericComboBox
                    Case "ComboBox" : c = New WinForm.ComboBox With {.ComboList = el.GetAttribute("List")}
                    Case "CheckBox" : c = New SWF.CheckBox With {.Text = caption}
                    Case "DropBox" : c = New WinForm.DropBox With {.DropDownForm = Forms(el.GetAttribute("DropDownForm"))}
                    Case "WebBrowser" : c = New WinForm.WebBrowser
                    Case "Chart" : c = New WinForm.Chart
                    Case "DateTimePicker"
                        Dim d As New WinForm.DateTimePicker With {.Format = SWF.DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm"}
                        If handler <> "" Then late.Add(Sub() AddHandler d.ValueChanged, Sub() Invoke(handler, New ControlEventArgs(Me, d)))
                        c = d
                    Case "Button"
                        Dim b As New SWF.Button With {.Text = If(caption = "", el.GetAttribute("Name"), caption), .AutoSize = True}
                        AddHandler b.Click, Sub()
                                                If el.GetAttribute("AddNew") <> "" Then Tables(el.GetAttribute("AddNew")).AddNew()
                                                If el.GetAttribute("Open") <> "" Then Forms(el.GetAttribute("Open")).Open()
                                                If handler <> "" Then Invoke(handler, New ControlEventArgs(Me, b))
                                            End Sub
                        c = b
                    Case "TreeView"
                        Dim tv As New WinForm.TreeView With {.Width = 220, .Height = 320}
                        AddHandler tv.AfterSelect, Sub(s, a) Invoke(handler, New TreeViewEventArgs(Me, CType(a.Node, WinForm.TreeNode)))
                        c = tv
                    Case "Table"
                        Dim g As New SWF.DataGridView With {.Width = 860, .Height = 240}
                        Dim t As Table
                        If el.GetAttribute("Table") <> "" Then
                            t = Tables(el.GetAttribute("Table"))
                        Else
                            t = New Table(Name & "_" & el.GetAttribute("Name"), If(el.GetAttribute("DataTable") = "", Nothing, DataTables(el.GetAttribute("DataTable"))))
                            Tables(t.Name) = t
                        End If
                        t.Attach(g)
                        AddHandler Window.FormClosed, Sub() t.Detach(g)
                        grids.Add(t)
                        c = g
                End Select
                c.Name = el.GetAttribute("Name")
                If caption <> "" AndAlso (TypeOf c Is SWF.TextBoxBase OrElse TypeOf c Is SWF.ComboBox OrElse TypeOf c Is SWF.DateTimePicker) Then
                    panel.Controls.Add(New SWF.Label With {.AutoSize = True, .Text = caption, .Margin = New SWF.Padding(3, 8, 0, 0)})
                End If
                If bind <> "" Then
                    Dim table = Tables(bind.Substring(0, bind.LastIndexOf("."c)))
                    Dim prop = If(TypeOf c Is SWF.CheckBox, "Checked", If(TypeOf c Is SWF.DateTimePicker, "Value", "Text"))
                    table.Bound.Add(c.DataBindings.Add(prop, table.BindingSource, bind.Substring(bind.LastIndexOf("."c) + 1), True, SWF.DataSourceUpdateMode.OnPropertyChanged))
                End If
                panel.Controls.Add(c)
                Items(c.Name) = c
            Next
            Dim timer As SWF.Timer = Nothing
            If Def.GetAttribute("TimerTick") <> "" Then
                ' This stub's timer always ticks once a second and its interval cannot be set,
                ' unlike the host's form, which lets its timer interval be set.
                timer = New SWF.Timer With {.Interval = 1000}
                AddHandler timer.Tick, Sub() Raise("TimerTick", New FormEventArgs(Me))
            End If
            AddHandler Window.FormClosed, Sub()
                                              If timer IsNot Nothing Then timer.Dispose()
                                              Window = Nothing
                                              DropDownBox = Nothing
                                              Raise("AfterClose", New FormEventArgs(Me))
                                          End Sub
            Window.Show()
            For Each t In grids
                t.ApplyCols()
            Next
            For Each a In late
                a()
            Next
            If timer IsNot Nothing Then timer.Start()
            Raise("AfterLoad", New FormEventArgs(Me))
        End Sub
    End Class

End Namespace

Namespace Foxtable.WinForm

    Public Class TextBox
        Inherits SWF.TextBox

        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = CStr(value)
            End Set
        End Property
    End Class

    Public Class NumericComboBox
        Inherits TextBox

        Public Shadows Property Value As Object
            Get
                Return Val(Text)
            End Get
            Set(value As Object)
                Text = CStr(value)
            End Set
        End Property
    End Class

    Public Class ComboBox
        Inherits SWF.ComboBox

        Public Property ComboList As String
            Get
                Return String.Join("|", Items.Cast(Of Object))
            End Get
            Set(value As String)
                Items.Clear()
                If value <> "" Then Items.AddRange(value.Split("|"c))
            End Set
        End Property

        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = CStr(value)
            End Set
        End Property
    End Class

    Public Class DateTimePicker
        Inherits SWF.DateTimePicker
        Private Blank As Boolean

        ' A null date shows blank; a date set or picked there is the value, even the one it hid.
        Public Shadows Property Value As Object
            Get
                Return If(Blank, CObj(DBNull.Value), MyBase.Value)
            End Get
            Set(value As Object)
                If Not TypeOf value Is Date Then
                    ShowBlank(True)
                ElseIf Blank AndAlso MyBase.Value = CDate(value) Then
                    OnValueChanged(EventArgs.Empty)
                Else
                    MyBase.Value = CDate(value)
                End If
            End Set
        End Property

        Private Sub ShowBlank(blank As Boolean)
            Me.Blank = blank
            CustomFormat = If(blank, " ", "yyyy-MM-dd HH:mm")
            Invalidate()
        End Sub

        Protected Overrides Sub OnValueChanged(e As EventArgs)
            ShowBlank(False)
            MyBase.OnValueChanged(e)
        End Sub

        ' A blank picker that is opened or typed into takes the date it then shows (Mono raises no CloseUp);
        ' it starts at the current minute, as it shows no seconds.
        Public Sub New()
            Dim now = Date.Now
            MyBase.Value = now.AddTicks(-now.Ticks Mod TimeSpan.TicksPerMinute)
            AddHandler DropDown, Sub() If Blank Then OnValueChanged(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnKeyPress(e As SWF.KeyPressEventArgs)
            If Blank Then OnValueChanged(e)
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    ' A text box whose click opens its drop-down form; that form's DropDownBox is this box.
    Public Class DropBox
        Inherits TextBox
        Public DropDownForm As Form

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            OpenDropdown()
        End Sub

        Public Sub OpenDropdown()
            DropDownForm.Open()
            DropDownForm.DropDownBox = Me
        End Sub

        Public Sub CloseDropdown()
            DropDownForm.Close()
        End Sub
    End Class

    Public Class TreeNode
        Inherits SWF.TreeNode
        Public ReadOnly DataRow As DataRow

        Public Sub New(text As String, row As DataRow)
            MyBase.New(text)
            DataRow = row
        End Sub
    End Class

    Public Class TreeNodes
        Private ReadOnly Owner As TreeView

        Public Sub New(owner As TreeView)
            Me.Owner = owner
        End Sub

        Public Sub Insert(text As String, index As Integer)
            Owner.BaseNodes.Insert(index, New TreeNode(text, Nothing))
        End Sub
    End Class

    Public Class TreeView
        Inherits SWF.TreeView

        Friend ReadOnly Property BaseNodes As SWF.TreeNodeCollection
            Get
                Return MyBase.Nodes
            End Get
        End Property

        Public Shadows ReadOnly Property Nodes As TreeNodes
            Get
                Return New TreeNodes(Me)
            End Get
        End Property

        ' One level per column ("一级|二级|..."); a node keeps the first row that made it.
        Public Sub BuildTree(table As String, columns As String)
            MyBase.Nodes.Clear()
            For Each r In DataTables(table).DataRows
                Dim level = MyBase.Nodes
                For Each col In columns.Split("|"c)
                    Dim v = CStr(r(col))
                    If v = "" Then Exit For
                    Dim n = level.Cast(Of SWF.TreeNode).FirstOrDefault(Function(x) x.Text = v)
                    If n Is Nothing Then
                        n = New TreeNode(v, r)
                        level.Add(n)
                    End If
                    level = n.Nodes
                Next
            Next
        End Sub
    End Class

    ' Stands in for the host's browser control: it shows the address it is sent to.
    Public Class WebBrowser
        Inherits SWF.Label
        Public ScriptErrorsSuppressed As Boolean

        Public Sub New()
            AutoSize = True
        End Sub

        Public Property Address As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public ReadOnly Property BaseControl As WebBrowser
            Get
                Return Me
            End Get
        End Property

        Public Sub Navigate(url As String)
            Address = url
        End Sub
    End Class

End Namespace
