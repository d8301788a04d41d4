Namespace App.Resources
''' <summary>
''' The program's strings, each member named by its number: arguments, request modes, response codes,
''' separators and texts.
''' </summary>
Friend NotInheritable Class StringTable
    ''' <summary>The empty default.</summary>
    Friend Shared Function GetString22() As String
        Return ""
    End Function
    ''' <summary>The flag of the purchased-trial and no-network phrases, and the prefix of a trial response.</summary>
    Friend Shared Function GetString36() As String
        Return "T"
    End Function
    ''' <summary>The file mask of the data file beside the program.</summary>
    Friend Shared Function GetString58() As String
        Return "*.alvi"
    End Function
    ''' <summary>The separator of a request's phrases.</summary>
    Friend Shared Function GetString66() As String
        Return "|"
    End Function
    Friend Shared Function GetString89() As String
        Return "frmInvisible"
    End Function
    Friend Shared Function GetString90() As String
        Return "AlviRio"
    End Function
    ''' <summary>The alert's text when no message is given; {0} is the app's name.</summary>
    Friend Shared Function GetString91() As String
        Return "{0} needs to be activated. Click here to activate."
    End Function
    ''' <summary>First argument: the licence commands 103 to 106.</summary>
    Friend Shared Function GetString92() As String
        Return "/licenses"
    End Function
    ''' <summary>First argument: an encoded activation key for the activation window.</summary>
    Friend Shared Function GetString93() As String
        Return "/key"
    End Function
    ''' <summary>The key that decodes the argument of command 93.</summary>
    Friend Shared Function GetString94() As String
        Return "AlviRio activation"
    End Function
    ''' <summary>First argument, upper case: keep a network licence server.</summary>
    Friend Shared Function GetString95() As String
        Return "/NETWORK"
    End Function
    ''' <summary>First argument, upper case: ask for a purchased trial.</summary>
    Friend Shared Function GetString96() As String
        Return "/TRIAL"
    End Function
    Friend Shared Function GetString97() As String
        Return "Error: "
    End Function
    ''' <summary>Request mode, upper case: import a licence file.</summary>
    Friend Shared Function GetString98() As String
        Return "IMPORT"
    End Function
    ''' <summary>Request mode, upper case: the code of a product.</summary>
    Friend Shared Function GetString99() As String
        Return "CODE"
    End Function
    ''' <summary>Response: the key of a code request is wrong.</summary>
    Friend Shared Function GetString100() As String
        Return "WRONGKEY"
    End Function
    ''' <summary>Response: the activation is asked of the server.</summary>
    Friend Shared Function GetString101() As String
        Return "ACTIVATING"
    End Function
    ''' <summary>Response: not licensed.</summary>
    Friend Shared Function GetString102() As String
        Return "NOTLICENSED"
    End Function
    ''' <summary>Licence command: make each listed product's licence.</summary>
    Friend Shared Function GetString103() As String
        Return "/make"
    End Function
    ''' <summary>Licence command: make each listed product's licence, then deactivate it.</summary>
    Friend Shared Function GetString104() As String
        Return "/deactivate"
    End Function
    ''' <summary>Licence command: the alert, then the activation of the products that need it.</summary>
    Friend Shared Function GetString105() As String
        Return "/alert"
    End Function
    ''' <summary>Licence command: the alert, then the activation of one product.</summary>
    Friend Shared Function GetString106() As String
        Return "/alertproduct"
    End Function
    ''' <summary>The separator of the products in a product list.</summary>
    Friend Shared Function GetString107() As String
        Return ";"
    End Function
    ''' <summary>The separator of a product's name and code in a product list.</summary>
    Friend Shared Function GetString108() As String
        Return "="
    End Function
End Class
End Namespace
