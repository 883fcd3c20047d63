' Stand-in for Telerik UI for WinForms (not served here): only what this project's files call.
Imports System.ComponentModel

Namespace Telerik.WinControls

    Public Enum ElementVisibility
        Visible = 0
        Hidden = 1
        Collapsed = 2
    End Enum

    Public Class RadPropertyMetadata
        Public ReadOnly Property DefaultValue As Object
        Public Sub New(ByVal defaultValue As Object)
            Me.DefaultValue = defaultValue
        End Sub
    End Class

    Public Class RadProperty
        Public ReadOnly Property Name As String
        Public ReadOnly Property PropertyType As Type
        Public ReadOnly Property OwnerType As Type
        Public ReadOnly Property Metadata As RadPropertyMetadata

        Private Sub New(ByVal name As String, ByVal propertyType As Type, ByVal ownerType As Type, ByVal metadata As RadPropertyMetadata)
            Me.Name = name : Me.PropertyType = propertyType : Me.OwnerType = ownerType : Me.Metadata = metadata
        End Sub

        Public Shared Function Register(ByVal name As String, ByVal propertyType As Type, ByVal ownerType As Type, ByVal metadata As RadPropertyMetadata) As RadProperty
            Return New RadProperty(name, propertyType, ownerType, metadata)
        End Function
    End Class

    Public Class RadPropertyChangedEventArgs : Inherits EventArgs
        Public ReadOnly Property [Property] As RadProperty
        Public ReadOnly Property OldValue As Object
        Public ReadOnly Property NewValue As Object
        Public Sub New(ByVal [property] As RadProperty, ByVal oldValue As Object, ByVal newValue As Object)
            Me.Property = [property] : Me.OldValue = oldValue : Me.NewValue = newValue
        End Sub
    End Class

    Public Delegate Sub RadPropertyChangedEventHandler(ByVal sender As Object, ByVal e As RadPropertyChangedEventArgs)

    ''' <summary>Holds values of registered properties; an unset property reads its metadata default.</summary>
    Public Class RadObject : Inherits Component
        Private ReadOnly Values As New Dictionary(Of RadProperty, Object)

        Public Event RadPropertyChanged As RadPropertyChangedEventHandler

        Public Function GetValue(ByVal [property] As RadProperty) As Object
            Dim v As Object = Nothing
            If Values.TryGetValue([property], v) Then Return v
            If [property].Metadata Is Nothing Then Return Nothing
            Return [property].Metadata.DefaultValue
        End Function

        Public Sub SetValue(ByVal [property] As RadProperty, ByVal value As Object)
            Dim old As Object = GetValue([property])
            Values([property]) = value
            If Not Object.Equals(old, value) Then RaiseEvent RadPropertyChanged(Me, New RadPropertyChangedEventArgs([property], old, value))
        End Sub
    End Class

    ''' <summary>The element tree root of a control; only its padding is held.</summary>
    Public Class RootRadElement
        Public Property Padding As Padding
    End Class

    ''' <summary>A menu entry, tile or group: text, visibility and a Click.</summary>
    Public Class RadItem : Inherits RadObject
        Private _Text As String = ""
        Private _Visibility As ElementVisibility = ElementVisibility.Visible
        Private _Enabled As Boolean = True
        Private _Font As Font

        Public Property Name As String = ""
        Public Property Tag As Object

        Public Event Click As EventHandler

        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
                If ToolItem IsNot Nothing Then ToolItem.Text = value
            End Set
        End Property

        Public Property Visibility As ElementVisibility
            Get
                Return _Visibility
            End Get
            Set(ByVal value As ElementVisibility)
                _Visibility = value
                ' Hidden and Collapsed both hide the menu entry and free its space in this stub,
                ' whereas in Telerik a Hidden element still keeps its layout space and only
                ' Collapsed frees it.
                If ToolItem IsNot Nothing Then ToolItem.Visible = (value = ElementVisibility.Visible)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(ByVal value As Boolean)
                _Enabled = value
                If ToolItem IsNot Nothing Then ToolItem.Enabled = value
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _Font
            End Get
            Set(ByVal value As Font)
                _Font = value
                If ToolItem IsNot Nothing AndAlso value IsNot Nothing Then ToolItem.Font = value
            End Set
        End Property

        ''' <summary>The WinForms menu item that shows this item, if it is a menu entry.</summary>
        Friend ToolItem As ToolStripItem

        Protected Sub SetToolItem(ByVal item As ToolStripItem)
            ToolItem = item
            AddHandler item.Click, Sub(s, e) OnClick(e)
        End Sub

        Protected Overridable Sub OnClick(ByVal e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub

        Public Sub PerformClick()
            If Enabled Then OnClick(EventArgs.Empty)
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class RadItemCollection : Inherits System.Collections.ObjectModel.Collection(Of RadItem)
        Public Sub AddRange(ByVal items As RadItem())
            For Each i As RadItem In items
                Add(i)
            Next
        End Sub
    End Class

End Namespace

Namespace Telerik.WinControls.UI

    Public Class RadButton : Inherits Button : Implements ISupportInitialize
        ''' <summary>
        ''' ThemeName is only held in this stub, on this and every other control below that has it;
        ''' on the Telerik controls, setting it applies the named theme.
        ''' </summary>
        Public Property ThemeName As String = ""
        ''' <summary>
        ''' RootElement here only keeps a Padding that nothing reads, so it has no effect on layout;
        ''' in Telerik, the root element's padding moves the control's content.
        ''' </summary>
        Public ReadOnly Property RootElement As New RootRadElement
        Public Property ImageAlignment As ContentAlignment
            Get
                Return ImageAlign
            End Get
            Set(ByVal value As ContentAlignment)
                ImageAlign = value
            End Set
        End Property
        ''' <summary>
        ''' BeginInit and EndInit are empty in this stub, on this and every control below; Telerik
        ''' controls suspend and resume their initialization between these calls.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadLabel : Inherits Label : Implements ISupportInitialize
        Public Property ThemeName As String = ""
        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(ByVal value As ContentAlignment)
                TextAlign = value
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadMenuItem : Inherits RadItem
        Public Sub New()
            SetToolItem(New ToolStripMenuItem())
        End Sub
        Public Sub New(ByVal text As String)
            Me.New()
            Me.Text = text
        End Sub
    End Class

    Public Class RadMenuSeparatorItem : Inherits RadItem
        Public Sub New()
            SetToolItem(New ToolStripSeparator())
        End Sub
    End Class

    ''' <summary>A button that drops down its Items as a menu below itself.</summary>
    Public Class RadDropDownButton : Inherits Button : Implements ISupportInitialize
        Public ReadOnly Property Items As New RadItemCollection
        Public Property ThemeName As String = ""
        Private ReadOnly Menu As New ContextMenuStrip

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Menu.Items.Clear()
            For Each i As RadItem In Items
                If i.ToolItem IsNot Nothing Then Menu.Items.Add(i.ToolItem)
            Next
            Menu.Show(Me, New Point(0, Height))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The menu a grid is about to show; handlers may add items to it.</summary>
    Public Class RadContextMenu
        Public ReadOnly Property Items As New RadItemCollection
    End Class

    Public Class ContextMenuOpeningEventArgs : Inherits CancelEventArgs
        Public ReadOnly Property ContextMenu As RadContextMenu
        Public Sub New(ByVal menu As RadContextMenu)
            ContextMenu = menu
        End Sub
    End Class

    Public Delegate Sub ContextMenuOpeningEventHandler(ByVal sender As Object, ByVal e As ContextMenuOpeningEventArgs)

#Region " Lists "

    ''' <summary>A list entry: display Text, a Value, and whether its list has it selected.</summary>
    Public Class RadListDataItem
        Private _Text As String = ""
        Private _Selected As Boolean
        Friend Owner As ListControl

        Public Property Value As Object

        Public Sub New()
        End Sub
        Public Sub New(ByVal text As String)
            _Text = text
        End Sub
        Public Sub New(ByVal text As String, ByVal value As Object)
            _Text = text : Me.Value = value
        End Sub

        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
            End Set
        End Property

        Private Function OwnerIndex() As Integer
            If TypeOf Owner Is RadListControl Then Return DirectCast(Owner, RadListControl).Items.IndexOf(Me)
            If TypeOf Owner Is RadDropDownList Then Return DirectCast(Owner, RadDropDownList).Items.IndexOf(Me)
            Return -1
        End Function

        Public Property Selected As Boolean
            Get
                Dim i As Integer = OwnerIndex()
                If i < 0 Then Return _Selected
                If TypeOf Owner Is ListBox Then Return DirectCast(Owner, ListBox).GetSelected(i)
                Return DirectCast(Owner, ComboBox).SelectedIndex = i
            End Get
            Set(ByVal value As Boolean)
                _Selected = value
                Dim i As Integer = OwnerIndex()
                If i < 0 Then Return
                If TypeOf Owner Is ListBox Then
                    Dim lst As ListBox = DirectCast(Owner, ListBox)
                    If lst.SelectionMode <> SelectionMode.None Then lst.SetSelected(i, value)
                Else
                    Dim cbo As ComboBox = DirectCast(Owner, ComboBox)
                    If value Then
                        cbo.SelectedIndex = i
                    ElseIf cbo.SelectedIndex = i Then
                        cbo.SelectedIndex = -1
                    End If
                End If
            End Set
        End Property

        Friend Sub ApplyPendingSelection()
            If _Selected Then Selected = True
        End Sub

        Public Overrides Function ToString() As String
            Return _Text
        End Function
    End Class

    ''' <summary>The items of a list control, kept in step with the WinForms list underneath.</summary>
    Public Class RadListDataItemCollection : Implements IEnumerable(Of RadListDataItem)
        Private ReadOnly Owner As ListControl
        Private ReadOnly BaseItems As IList
        Private ReadOnly List As New List(Of RadListDataItem)

        Friend Sub New(ByVal owner As ListControl, ByVal baseItems As IList)
            Me.Owner = owner : Me.BaseItems = baseItems
        End Sub

        Private Function Wrap(ByVal item As Object) As RadListDataItem
            If TypeOf item Is RadListDataItem Then Return DirectCast(item, RadListDataItem)
            Return New RadListDataItem(If(item Is Nothing, "", item.ToString()), item)
        End Function

        Public Sub Add(ByVal item As Object)
            Insert(List.Count, item)
        End Sub

        Public Sub Insert(ByVal index As Integer, ByVal item As Object)
            Dim it As RadListDataItem = Wrap(item)
            it.Owner = Owner
            List.Insert(index, it)
            BaseItems.Insert(index, it)
            it.ApplyPendingSelection()
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            List(index).Owner = Nothing
            List.RemoveAt(index)
            BaseItems.RemoveAt(index)
        End Sub

        Public Sub Clear()
            For Each it As RadListDataItem In List
                it.Owner = Nothing
            Next
            List.Clear()
            BaseItems.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As RadListDataItem
            Get
                Return List(index)
            End Get
        End Property

        Public Function IndexOf(ByVal item As RadListDataItem) As Integer
            Return List.IndexOf(item)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of RadListDataItem) Implements IEnumerable(Of RadListDataItem).GetEnumerator
            Return List.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class RadListControl : Inherits ListBox : Implements ISupportInitialize
        Private _Items As RadListDataItemCollection

        ''' <summary>
        ''' Held only in this stub, and the list is never sorted by it; in Telerik, the list uses it
        ''' when comparing item texts for sorting.
        ''' </summary>
        Public Property CaseSensitiveSort As Boolean
        Public Property ThemeName As String = ""

        Public Shadows ReadOnly Property Items As RadListDataItemCollection
            Get
                If _Items Is Nothing Then _Items = New RadListDataItemCollection(Me, MyBase.Items)
                Return _Items
            End Get
        End Property

        Public Shadows ReadOnly Property SelectedItem As RadListDataItem
            Get
                Return TryCast(MyBase.SelectedItem, RadListDataItem)
            End Get
        End Property

        ''' <summary>The selected items in list order, as a snapshot.</summary>
        Public Shadows ReadOnly Property SelectedItems As List(Of RadListDataItem)
            Get
                Dim l As New List(Of RadListDataItem)
                For Each o As Object In MyBase.SelectedItems
                    l.Add(DirectCast(o, RadListDataItem))
                Next
                Return l
            End Get
        End Property

        Public Sub SelectAll()
            If SelectionMode = SelectionMode.MultiSimple OrElse SelectionMode = SelectionMode.MultiExtended Then
                For i As Integer = 0 To Items.Count - 1
                    SetSelected(i, True)
                Next
            ElseIf Items.Count > 0 Then
                SelectedIndex = 0
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadDropDownList : Inherits ComboBox : Implements ISupportInitialize
        Private _Items As RadListDataItemCollection

        ''' <summary>
        ''' These three are only held in this stub. In Telerik they set how many items the drop-down
        ''' shows, whether its opening is animated, and whether the selected item's image appears in
        ''' the editor.
        ''' </summary>
        Public Property DefaultItemsCountInDropDown As Integer
        Public Property DropDownAnimationEnabled As Boolean
        Public Property ShowImageInEditorArea As Boolean
        Public Property ThemeName As String = ""
        ''' <summary>Held only; 0 means the list's own default.</summary>
        Public Shadows Property MaxDropDownItems As Integer

        Public Shadows ReadOnly Property Items As RadListDataItemCollection
            Get
                If _Items Is Nothing Then _Items = New RadListDataItemCollection(Me, MyBase.Items)
                Return _Items
            End Get
        End Property

        Public Shadows ReadOnly Property SelectedItem As RadListDataItem
            Get
                Return TryCast(MyBase.SelectedItem, RadListDataItem)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A combo box whose rows come from a grid (EditorControl) bound to the same data, so
    ''' SelectedIndex is a row of EditorControl.Rows.</summary>
    Public Class RadMultiColumnComboBox : Inherits ComboBox : Implements ISupportInitialize
        Public ReadOnly Property EditorControl As New RadGridView

        Public Sub New()
            BindingContext = New BindingContext()
        End Sub

        Public Shadows Property DataSource As Object
            Get
                Return EditorControl.DataSource
            End Get
            Set(ByVal value As Object)
                EditorControl.DataSource = value
                MyBase.DataSource = EditorControl.BoundView
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

#End Region

#Region " Property grid "

    Public Class PropertyStoreItem
        Public Property PropertyType As Type
        Public Property PropertyName As String
        Public Property Value As Object
        Public Property Label As String
        Public Property Description As String
        Public Property Category As String

        Public Sub New(ByVal propertyType As Type, ByVal propertyName As String, ByVal value As Object)
            Me.PropertyType = propertyType : Me.PropertyName = propertyName : Me.Value = value : Me.Label = propertyName
        End Sub
        Public Sub New(ByVal propertyType As Type, ByVal propertyName As String, ByVal value As Object, ByVal description As String)
            Me.New(propertyType, propertyName, value)
            Me.Description = description
        End Sub
        Public Sub New(ByVal propertyType As Type, ByVal propertyName As String, ByVal value As Object, ByVal description As String, ByVal category As String)
            Me.New(propertyType, propertyName, value, description)
            Me.Category = category
        End Sub
    End Class

    ''' <summary>A bag of properties; the property grid shows one row per item and edits its Value.</summary>
    Public Class RadPropertyStore
        Inherits System.Collections.ObjectModel.Collection(Of PropertyStoreItem)
        Implements ICustomTypeDescriptor

        Private Function GetProperties(ByVal attributes As Attribute()) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Dim l As New List(Of PropertyDescriptor)
            For Each it As PropertyStoreItem In Me
                l.Add(New StoreItemDescriptor(it))
            Next
            Return New PropertyDescriptorCollection(l.ToArray())
        End Function
        Private Function GetProperties0() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return GetProperties(Nothing)
        End Function
        Private Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            Return AttributeCollection.Empty
        End Function
        Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return Nothing
        End Function
        Private Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
            Return Nothing
        End Function
        Private Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return Nothing
        End Function
        Private Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return Nothing
        End Function
        Private Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            Return Nothing
        End Function
        Private Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
            Return Nothing
        End Function
        Private Function GetEvents(ByVal attributes As Attribute()) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return EventDescriptorCollection.Empty
        End Function
        Private Function GetEvents0() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return EventDescriptorCollection.Empty
        End Function
        Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function

        Private Class StoreItemDescriptor : Inherits PropertyDescriptor
            Private ReadOnly Item As PropertyStoreItem
            Public Sub New(ByVal item As PropertyStoreItem)
                MyBase.New(item.PropertyName, New Attribute() {New DisplayNameAttribute(item.Label), New DescriptionAttribute(If(item.Description, "")), New CategoryAttribute(If(item.Category, "Misc"))})
                Me.Item = item
            End Sub
            Public Overrides ReadOnly Property ComponentType As Type
                Get
                    Return GetType(RadPropertyStore)
                End Get
            End Property
            Public Overrides ReadOnly Property IsReadOnly As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType As Type
                Get
                    Return If(Item.PropertyType, GetType(Object))
                End Get
            End Property
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return Item.Value
            End Function
            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Item.Value = value
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
    End Class

    ''' <summary>One row of the property grid; modified once its value differs from the value it
    ''' had when the object was selected.</summary>
    Public Class PropertyGridItem
        Private ReadOnly StoreItem As PropertyStoreItem
        Private ReadOnly OriginalValue As Object
        Friend Sub New(ByVal storeItem As PropertyStoreItem)
            Me.StoreItem = storeItem : OriginalValue = storeItem.Value
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return StoreItem.PropertyName
            End Get
        End Property
        Public Property Value As Object
            Get
                Return StoreItem.Value
            End Get
            Set(ByVal value As Object)
                StoreItem.Value = value
            End Set
        End Property
        Public ReadOnly Property IsModified As Boolean
            Get
                Return Not Object.Equals(OriginalValue, StoreItem.Value)
            End Get
        End Property
    End Class

    ''' <summary>A filter on the property grid's rows; only its value is held.</summary>
    Public Class PropertyGridFilter
        Public Property PropertyName As String = "Name"
        Public Property Value As Object
    End Class

    Public Class RadPropertyGrid : Inherits PropertyGrid : Implements ISupportInitialize
        Private ReadOnly _Items As New List(Of PropertyGridItem)
        ''' <summary>
        ''' Filters added here are never applied, so Items and the grid keep every row; Telerik's
        ''' property grid hides the rows that do not match its FilterDescriptors.
        ''' </summary>
        Public ReadOnly Property FilterDescriptors As New List(Of PropertyGridFilter)
        Public Property ThemeName As String = ""

        Public Shadows Property SelectedObject As Object
            Get
                Return MyBase.SelectedObject
            End Get
            Set(ByVal value As Object)
                _Items.Clear()
                If TypeOf value Is RadPropertyStore Then
                    For Each it As PropertyStoreItem In DirectCast(value, RadPropertyStore)
                        _Items.Add(New PropertyGridItem(it))
                    Next
                End If
                MyBase.SelectedObject = value
            End Set
        End Property

        Public ReadOnly Property Items As List(Of PropertyGridItem)
            Get
                Return _Items
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

#End Region

#Region " Panorama "

    Public Class RadTileElement : Inherits RadItem
    End Class

    Public Class TileGroupElement : Inherits RadItem
        Public ReadOnly Property Items As New RadItemCollection
    End Class

    ''' <summary>Shows its groups' visible tiles as plain boxes, group after group.</summary>
    Public Class RadPanorama : Inherits Panel : Implements ISupportInitialize
        Public ReadOnly Property Groups As New RadItemCollection
        Public Property ThemeName As String = ""

        Public Sub New()
            DoubleBuffered = True
        End Sub

        ''' <summary>
        ''' Tiles are painted here as fixed plain boxes with no themes, images or scrolling;
        ''' Telerik's panorama lays out and renders its tiles through its element tree.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim x As Integer = 10
            For Each g As RadItem In Groups
                Dim y As Integer = 10
                e.Graphics.DrawString(g.Text, Font, Brushes.Black, x, y)
                y += 25
                For Each t As RadItem In DirectCast(g, TileGroupElement).Items
                    If t.Visibility = ElementVisibility.Collapsed Then Continue For
                    If t.Visibility = ElementVisibility.Visible Then
                        Dim r As New Rectangle(x, y, 140, 60)
                        e.Graphics.FillRectangle(Brushes.SteelBlue, r)
                        e.Graphics.DrawString(t.Text, Font, Brushes.White, r)
                    End If
                    y += 70
                Next
                x += 160
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

#End Region

End Namespace
