Option Strict On
Option Explicit On
Imports System.IO
Imports System.Collections.Generic
''' <summary>
''' Holds name values and content type for settings
''' </summary>
Namespace Toolbox
''' <summary>
''' A folder setting with a fallback default path, plus named integer, text and double values.
''' </summary>
Public Class CustomContentFolder
    ''' <summary>
    ''' Currently valid are "Int", Double, "String"
    ''' </summary>
    Public Property Title As String
    Public Property SettingPath As String
    Public Property DefaultPath As String
    Public Property Integers As New Dictionary(Of String, Integer)
    Public Property Texts As New Dictionary(Of String, String)
    Public Property Doubles As New Dictionary(Of String, Double)
    Public Sub New()

    End Sub
    Public Sub New(title As String, settingpath As String, defaultPath As String)
        Me.Title = title
        Me.DefaultPath = defaultPath
        ' Nothing or "" both fall back to defaultPath.
        If settingpath = "" Then
            Me.SettingPath = defaultPath
        Else
            Me.SettingPath = settingpath
        End If
    End Sub
    ''' <summary>
    ''' Description appears als label in OokiiCommonDialog
    ''' </summary>
    ''' <remarks>Used in SoundFiles und Input- and Output Folder</remarks>
    Public Sub BrowseSettingPath(Description As String, Optional ShowNewFolderButton As Boolean = False)
        Dim chosenPath As String = Commons1.OokiiBrowseFolder(SettingPath, "", Description, ShowNewFolderButton)
        ' A cancelled dialog returns "", which leaves SettingPath unchanged.
        If chosenPath <> "" Then SettingPath = chosenPath
    End Sub
    ''' <summary>
    ''' With SettingPath "C:\Data", GetPath("In", "a.txt") gives "C:\Data\In\a.txt". A rooted part
    ''' replaces everything before it.
    ''' </summary>
    Public Function GetPath(ParamArray ar() As String) As String
        Dim pth As String = SettingPath
        For Each crumb As String In ar
            pth = System.IO.Path.Combine(pth, crumb)
        Next
        Return pth
    End Function
    Public Function GetDefaultPath(ParamArray ar() As String) As String
        Dim pth As String = DefaultPath
        For Each crumb As String In ar
            pth = System.IO.Path.Combine(pth, crumb)
        Next
        Return pth
    End Function
    ''' <summary>
    ''' if file or folder (ar(0)) in settingspath does exis return setpath else deaultpath
    ''' with the http serverfolders, that dynamic available, problematic
    ''' </summary>
    Public Function GetPath_DefaultSupport(ParamArray ar() As String) As String
        ' Falls back only when the combined path is neither a file nor a folder. The default path
        ' returned is not checked. With no arguments, SettingPath itself is tested.
        Dim pth As String = SettingPath
        For Each crumb As String In ar
            pth = System.IO.Path.Combine(pth, crumb)
        Next
        If System.IO.File.Exists(pth) Then Return pth
        If System.IO.Directory.Exists(pth) Then Return pth
        pth = DefaultPath
        For Each crumb As String In ar
            pth = System.IO.Path.Combine(pth, crumb)
        Next
        Return pth
    End Function
End Class
End Namespace
