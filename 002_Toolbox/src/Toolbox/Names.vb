Namespace Toolbox
''' <summary>
''' Fixed names of the library: the embedded images, the Caption marker of SelectObjectsDialog,
''' the signs of LengthToArchitecture and the text that ComboBox_Filter keeps out of its list.
''' </summary>
Public Module Names
    ''' <summary>
    ''' As PropertyName of SelectObjectsDialog.PopulateItems, shows the object itself; as
    ''' ColumnHeader, hides the header.
    ''' </summary>
    Public Const Caption As String = "(Caption)"

    Friend Const DotImages As String = "Images."
    Friend Const PathImages As String = "Images/"
    Friend Const DotExtBmp As String = ".bmp"
    Friend Const DotExtPng As String = ".png"

    Friend Const InchSign As String = """"
    Friend Const FeetSign As String = "'"
    Friend Const ftSign As String = "'-"
    Friend Const Slash As String = "/"
    Friend Const line_Feed As String = vbLf

    Friend Const NoFilterText As String = ""
End Module

''' <summary>
''' The embedded image of each Icons.IconName.
''' </summary>
Friend NotInheritable Class IconList
    Friend Const iActive As String = "verified_24x24"
    Friend Const iOn As String = "checkmarkred_24x24"
    Friend Const iOff As String = "crossred_24x24"
    Friend Const iNone As String = "crosswhite_24x24"
    Friend Const iAdd As String = "add_24x24"
    Friend Const iDelete As String = "delete_24x24"
    Friend Const iFreeze As String = "down_24x24"
    Friend Const iLock As String = "Resource17"
    Friend Const iUnlock As String = "Resource18"
    Friend Const iUnused As String = "cross_16x16"
    Friend Const iUsed As String = "checkmarkwhite_24x24"
    Friend Const iRefresh As String = "update_24x24"
    Friend Const iThaw As String = "up_24x24"
    Friend Const iLogoSmall As String = "about_144x144"
    Friend Const iOpen As String = "notepad_24x24"
    Friend Const iSave As String = "save_24x24"
    Friend Const iNew As String = "ReportTemplate_Site"
    Friend Const iNotFound As String = "questionGrey_16x16"
End Class

''' <summary>
''' Texts of ProgressionBarX and TextboxX.
''' </summary>
Friend NotInheritable Class TXT
    Friend NotInheritable Class Time_Elapsed
        Friend Const BeforeStep As String = " - step "
        Friend Const BeforeTotal As String = " of "
    End Class
    Friend Const Value_Error_PositiveNonZero As String = "The value must be positive and not zero."
    Friend Const Value_Error_NonZero As String = "The value must not be zero."
    Friend Const Value_Error_Positive As String = "The value must be positive."
    Friend Const Value_Error_Invalid As String = "The value is not valid."
End Class
End Namespace
