' Supplies toolbar and status images loaded from the running assembly. GetIcon maps each IconName
' value to a name in IconList and hands that name to Loadicon. Loadicon tries a fixed list of
' embedded manifest resource names and then falls back to the project resource manager's byte
' data. It returns Nothing if nothing matches or anything throws, so callers must allow for a
' missing image.
Imports System.Drawing
Imports System.IO
Imports System.Reflection

Namespace Toolbox
Public Class Icons

    ''' <summary>
    ''' The private constructor means the class is never instantiated and only its shared members
    ''' are used.
    ''' </summary>
    Private Sub New()
    End Sub

    Enum IconName
        iActive
        [On]
        iOff
        iNone
        iAdd
        iDelete
        iFreeze
        iLock
        iUnlock
        iUnused
        iUsed
        iRefresh
        iThaw
        iLogoSmall
        iOpen
        iSave
        iNew
    End Enum

    ''' <summary>
    ''' Returns a new Bitmap that the caller owns, so each call decodes the resource again. Each
    ''' candidate stream is closed after copying, because the copy no longer depends on it.
    ''' </summary>
    Private Shared Function Loadicon(ByVal icon As String) As Image
        Try
            Dim assembly As Assembly = Assembly.GetExecutingAssembly()
            Dim buffer As [Byte]() = Nothing

            ' Tried in order, and the first name that resolves wins. The two folder prefixes come
            ' before the bare name, and within each prefix .bmp comes before .png.
            Dim lsImgPath() As String = {Names.DotImages + icon + Names.DotExtBmp, Names.DotImages + icon + Names.DotExtPng, _
                                         Names.PathImages + icon + Names.DotExtBmp, Names.PathImages + icon + Names.DotExtPng, _
                                         icon + Names.DotExtBmp, icon + Names.DotExtPng}
            For Each sImgPath As String In lsImgPath
                Using Stream As Stream = assembly.GetManifestResourceStream(sImgPath)
                    If Stream IsNot Nothing Then
                        ' A copy, as the image read from a stream needs that stream while it lives.
                        Using loaded As Image = Image.FromStream(Stream)
                            Return New Bitmap(loaded)
                        End Using
                    End If
                End Using
            Next

            'using project resource image
            buffer = TryCast(Global.LogViewer.ResourceAccessor.Manager.GetObject(icon), Byte())
            ' A missing entry, or one that is not a byte array, makes TryCast yield Nothing. An
            ' empty array is skipped too, because Image.FromStream would throw on it.
            If buffer Is Nothing = False AndAlso buffer.Length > 0 Then
                Using ms As New IO.MemoryStream(buffer)
                    Using loaded As Image = Image.FromStream(ms)
                        Return New Bitmap(loaded)
                    End Using
                End Using
            End If

        Catch exc As Exception
        End Try
        ' Reached when no candidate is found and when any step above throws, since the Catch
        ' swallows every exception.
        Return Nothing

    End Function

    ''' <summary>
    ''' The property takes a parameter, so it acts like a shared lookup function, and every read
    ''' loads a fresh image.
    ''' </summary>
    Public Shared ReadOnly Property GetIcon(ByVal iconName As Icons.IconName) As Image
        Get
            Select Case iconName
                Case Icons.IconName.iActive : Return Icons.Loadicon(IconList.iActive)
                Case Icons.IconName.iAdd : Return Icons.Loadicon(IconList.iAdd)
                Case Icons.IconName.iDelete : Return Icons.Loadicon(IconList.iDelete)
                Case Icons.IconName.iFreeze : Return Icons.Loadicon(IconList.iFreeze)
                Case Icons.IconName.iLock : Return Icons.Loadicon(IconList.iLock)
                Case Icons.IconName.iLogoSmall : Return Icons.Loadicon(IconList.iLogoSmall)
                Case Icons.IconName.iNone : Return Icons.Loadicon(IconList.iNone)
                Case Icons.IconName.iOff : Return Icons.Loadicon(IconList.iOff)
                ' The enum member is written [On] because On is a Visual Basic keyword. It maps to
                ' IconList.iOn.
                Case Icons.IconName.On : Return Icons.Loadicon(IconList.iOn)
                Case Icons.IconName.iRefresh : Return Icons.Loadicon(IconList.iRefresh)
                Case Icons.IconName.iThaw : Return Icons.Loadicon(IconList.iThaw)
                Case Icons.IconName.iUnlock : Return Icons.Loadicon(IconList.iUnlock)
                Case Icons.IconName.iUnused : Return Icons.Loadicon(IconList.iUnused)
                Case Icons.IconName.iUsed : Return Icons.Loadicon(IconList.iUsed)
                Case IconName.iNew : Return Icons.Loadicon(IconList.iNew)
                Case IconName.iOpen : Return Icons.Loadicon(IconList.iOpen)
                Case IconName.iSave : Return Icons.Loadicon(IconList.iSave)
                ' Every declared IconName member has its own case, so this branch is reached only
                ' by integers cast to IconName that match no member.
                Case Else : Return Icons.Loadicon(IconList.iNotFound) 'as initial
            End Select
        End Get
    End Property

End Class
End Namespace
