Imports System.ComponentModel

''' <summary>
''' Tab item holding its drop-down flag, its sub items and the arrow rectangle that the owning
''' selector assigns.
''' </summary>
Friend NotInheritable Class ConfigurableItem
    Inherits TabItemBase

    Private _layoutSuspended As Boolean
    Private _hasDropDown As Boolean
    Private _expanded As Boolean
    Private _clientBounds As Rectangle
    Private _arrowBounds As Rectangle
    Private _dropDownMenu As DropDownMenu
    Private _subItems As OwnedList

    ''' <summary>
    ''' These start as True to match the DefaultValue attributes, so the designer does not serialize
    ''' them when unchanged.
    ''' </summary>
    Public Sub New()
        _layoutSuspended = True
        _hasDropDown = True
        _subItems = New OwnedList()
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Active As Boolean
        Get
            ' When _hasDropDown is set, this reports IsExpanded. Otherwise it reads the base
            ' Selected. The setter always writes the base value, never _layoutSuspended.
            If _hasDropDown Then
                Return IsExpanded
            End If
            Return MyBase.Selected
        End Get
        Set(value As Boolean)
            MyBase.Selected = value
        End Set
    End Property

    <DefaultValue(True)>
    Public Property LayoutSuspended As Boolean
        Get
            Return _layoutSuspended
        End Get
        Set(value As Boolean)
            _layoutSuspended = value
            ' Changing the value re-runs the host layout at once.
            PerformHostLayout()
        End Set
    End Property

    <DefaultValue(True)>
    Public Property HasDropDown As Boolean
        Get
            Return _hasDropDown
        End Get
        Set(value As Boolean)
            _hasDropDown = value
            PerformHostLayout()
        End Set
    End Property

    ''' <summary>
    ''' Content serialization makes the designer write out the list's items instead of replacing the
    ''' list. The list is created once in the constructor.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property SubItems As OwnedList
        Get
            Return _subItems
        End Get
    End Property

    Friend Function GetBounds() As Rectangle
        Return _clientBounds
    End Function

    Friend Sub SetClientBounds(ByVal value As Rectangle)
        _clientBounds = value
    End Sub

    Friend Function GetArrowBounds() As Rectangle
        Return _arrowBounds
    End Function

    Friend Sub SetArrowBounds(ByVal value As Rectangle)
        _arrowBounds = value
    End Sub

    ''' <summary>
    ''' The sub items are shown while the item is expanded through SetExpanded.
    ''' </summary>
    Friend ReadOnly Property IsExpanded As Boolean
        Get
            ' True only while the base reports visible and the item has been marked expanded.
            If MyBase.Visible Then
                Return _expanded
            End If
            Return False
        End Get
    End Property

    Friend Sub SetExpanded(ByVal value As Boolean)
        _expanded = value
    End Sub

    Friend ReadOnly Property HasChildren As Boolean
        Get
            Return _subItems.Count > 0
        End Get
    End Property

    Friend Function GetDropDownMenu() As DropDownMenu
        Return _dropDownMenu
    End Function

    Friend Sub SetDropDownMenu(ByVal value As DropDownMenu)
        _dropDownMenu = value
    End Sub

    ''' <summary>
    ''' The base is attached first, then the list is pointed at this item as its owner.
    ''' </summary>
    Public Sub Attach(ByVal owner As TabSelectorControl)
        MyBase.Attach(owner, True)
        _subItems.SetOwner(Me)
    End Sub

End Class
