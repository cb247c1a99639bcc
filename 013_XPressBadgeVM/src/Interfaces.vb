''' <summary>
''' Editable-value kinds, plus contracts for selection state and for grouping under a parent ID.
''' </summary>
Public Enum EditableValueType
    TextBox
    CheckBox
    DatePicker
    Dropdown
    Image
End Enum
Public Interface ISelectable
    Property IsSelected As Boolean
End Interface

Public Interface IGroupable
    Property ParentID As Object
    Property IsGroup As Boolean
End Interface
