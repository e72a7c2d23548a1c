' Stand-in for the ComponentOne C1.Win.C1InputPanel library, written for this project; not the vendor's code.

Namespace C1.Win.C1InputPanel

    ''' <summary>What follows an item: Row ends the row after it, None keeps the next item on the same row.</summary>
    Public Enum BreakType
        None = 0
        Row = 1
    End Enum

    ''' <summary>Whether an item is shown. Hidden and Collapsed items are both left out of the layout.</summary>
    Public Enum Visibility
        Visible = 0
        Hidden = 1
        Collapsed = 2
    End Enum

    Public Enum InputComboBoxStyle
        DropDown = 0
        DropDownList = 1
    End Enum

End Namespace
