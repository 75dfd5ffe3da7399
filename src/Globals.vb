''' <summary>
''' These are skin values; the colours are ReadOnly fields because a Color cannot be a Const.
''' </summary>
Module Globals

    Public Const SKIN_SUBPILE_BORDER_WIDTH As Integer = 7 ' some constant from skin

    Public ReadOnly SKIN_SUBPILE_SELECTED_BORDER_COLOR As Color = Color.FromArgb(0, 255, 0) ' some constant from skin
    Public ReadOnly SKIN_SUBPILE_UNSELECTED_BORDER_COLOR As Color = Color.Black ' some constant from skin

End Module
