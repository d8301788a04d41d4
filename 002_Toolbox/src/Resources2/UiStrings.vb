Namespace Resources2
''' <summary>
''' Captions, separators and names of the LogViewer forms. Visual Basic ignores case, so one member
''' serves calls such as aO and ao.
''' </summary>
Friend NotInheritable Class UiStrings
    ''' <summary>The empty text.</summary>
    Friend Shared Function J() As String
        Return ""
    End Function
    ''' <summary>Between a column caption and its value in the header of a single log.</summary>
    Friend Shared Function aR() As String
        Return ": "
    End Function
    ''' <summary>Between the title line and the status line of the header.</summary>
    Friend Shared Function m() As String
        Return vbCrLf
    End Function
    ''' <summary>Ends the header; the Up and Down buttons look for it in the log.</summary>
    Friend Shared Function z() As String
        Return Toolbox.Commons1.LogTextSectionBreak
    End Function
    ''' <summary>Between a status and its error count.</summary>
    Friend Shared Function aA() As String
        Return ", "
    End Function
    ''' <summary>After an error count.</summary>
    Friend Shared Function [aS]() As String
        Return " errors"
    End Function
    ''' <summary>The font of the log text.</summary>
    Friend Shared Function aL() As String
        Return "Courier New"
    End Function
    Friend Shared Function aM() As String
        Return "&Close"
    End Function
    Friend Shared Function aN() As String
        Return "lvLogs"
    End Function
    ''' <summary>The caption of the log columns until LogTexts sets its own.</summary>
    Friend Shared Function N() As String
        Return "Logs"
    End Function
    Friend Shared Function aO() As String
        Return "Up"
    End Function
    Friend Shared Function aP() As String
        Return "Down"
    End Function
    Friend Shared Function aQ() As String
        Return "&Save"
    End Function
    Friend Shared Function aT() As String
        Return "&OK"
    End Function
    Friend Shared Function aG() As String
        Return "&Cancel"
    End Function
    Friend Shared Function af() As String
        Return "cmdCancel"
    End Function
    Friend Shared Function aU() As String
        Return "Select &all"
    End Function
    Friend Shared Function aV() As String
        Return "Select"
    End Function
    ''' <summary>Shown when OK is pressed with nothing selected.</summary>
    Friend Shared Function aW() As String
        Return "Please select an item first."
    End Function
End Class
End Namespace
