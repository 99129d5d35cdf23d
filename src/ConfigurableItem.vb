Imports System.ComponentModel

''' <summary>
''' Tab item holding the text and attachment flags and the client and strip rectangles that the
''' owning selector assigns.
''' </summary>
Friend NotInheritable Class ConfigurableItem
    Inherits TabItemBase

    Private _layoutSuspended As Boolean
    Private _showText As Boolean
    Private _isChecked As Boolean
    Private _clientBounds As Rectangle
    Private _stripBounds As Rectangle
    Private _dropDownMenu As DropDownMenu
    Private Shadows ImageList As OwnedList

    ''' <summary>
    ''' These start as True to match the DefaultValue attributes, so the designer does not serialize
    ''' them when unchanged.
    ''' </summary>
    Public Sub New()
        _layoutSuspended = True
        _showText = True
        ImageList = New OwnedList()
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Tag As Boolean
        Get
            ' When _showText is set, this reports IsAttached. Otherwise it reads the base
            ' LayoutSuspended. The setter always writes the base value, never _layoutSuspended.
            If _showText Then
                Return IsAttached()
            End If
            Return MyBase.LayoutSuspended
        End Get
        Set(value As Boolean)
            MyBase.LayoutSuspended = value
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
    Public Property Text As Boolean
        Get
            Return _showText
        End Get
        Set(value As Boolean)
            _showText = value
            PerformHostLayout()
        End Set
    End Property

    ''' <summary>
    ''' Content serialization makes the designer write out the list's items instead of replacing the
    ''' list. The list is created once in the constructor.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Visible As OwnedList
        Get
            Return ImageList
        End Get
    End Property

    Friend Function GetBounds() As Rectangle
        Return _clientBounds
    End Function

    Friend Sub SetClientBounds(ByVal value As Rectangle)
        _clientBounds = value
    End Sub

    Friend Function GetClipBounds() As Rectangle
        Return _stripBounds
    End Function

    Friend Sub SetStripBounds(ByVal value As Rectangle)
        _stripBounds = value
    End Sub

    Friend Function IsAttached() As Boolean
        ' True only while the base reports visible and the item has been marked checked.
        If MyBase.Visible Then
            Return _isChecked
        End If
        Return False
    End Function

    Friend Sub SetChecked(ByVal value As Boolean)
        _isChecked = value
    End Sub

    Friend ReadOnly Property HasChildren As Boolean
        Get
            Return ImageList.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' The sub items are shown while the item is checked through SetChecked.
    ''' </summary>
    Friend ReadOnly Property IsExpanded As Boolean
        Get
            Return IsAttached()
        End Get
    End Property

    ''' <summary>
    ''' True while the item is the host's selected item.
    ''' </summary>
    Friend ReadOnly Property IsHighlighted As Boolean
        Get
            Return MyBase.LayoutSuspended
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
        ImageList.SetOwner(Me)
    End Sub

End Class
