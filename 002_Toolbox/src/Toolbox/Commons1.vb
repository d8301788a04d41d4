Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Threading

Imports Microsoft.Win32

Namespace Toolbox
Public Class Commons1
    ''' <summary>
    ''' When True, LogTexts.Show opens no dialog.
    ''' </summary>
    Public Shared suppressedUI As Boolean = False
    Public Const LogTextSectionBreak As String = vbCrLf + "--------------------------" + vbCrLf

    ''' <summary>
    ''' Set only by Activate. While False, CombineImage and LogTexts.DisplayForm return Nothing and
    ''' LogTexts.Show does nothing.
    ''' </summary>
    Friend Shared IsActivated As Boolean

    ''' <summary>
    ''' Activates the library when the password matches
    ''' </summary>
    Public Shared Sub Activate(Password As String)
        If Password = "ACTIVATION_PASSWORD_PLACEHOLDER" Then IsActivated = True
    End Sub

    ''' <summary>
    ''' Returns inches. 27'-6 1/2" gives 27 * 12 + 6.5 = 330.5, "27 1/2" gives 27.5 and "3/4" gives
    ''' 0.75. Any exception inside returns 0 instead of propagating. IsFeetInchFormat is only ever
    ''' set to True, never reset, so a reused variable must be cleared by the caller.
    ''' </summary>
    Public Shared Function ValX(ByVal expression As String, Optional ByRef IsFeetInchFormat As Boolean = False) As Double
        Dim IsNegative As Boolean

        expression = expression.Trim
        ' Double val i`ve seen so far:
        ' Val("27 1/2")   : ' Returns 27.   
        ' Val("27-1/2")   : ' Returns 271.
        ' So needed to build the code below to getaround these issues.

        Try
            If expression = "" Then Return 0

            ' The sign is stripped first so every branch below parses a positive value. It is
            ' reapplied only at the end.
            If expression.Substring(0, 1) = "-" Then
                IsNegative = True
                expression = expression.Substring(1)
            End If

            Dim xVal As Double

            If expression Like "*'?*" OrElse expression Like "*'*""" OrElse expression Like "*' *" Then
                IsFeetInchFormat = True
                Dim Fe As Integer
                If expression Like "*'*" Then
                    Fe = expression.IndexOf("'")
                ElseIf expression Like "*' *" Then
                    Fe = expression.IndexOf("'")
                Else
                    Fe = expression.IndexOf("""")
                End If

                Dim F As String = expression.Substring(0, Fe)
                Dim I As String = expression.Substring(Fe + 1).Trim

                ' Drops the dash in forms like 27'-6" so the inch part parses as positive.
                If I.Substring(0, 1) = "-" Then
                    I = I.Substring(1)
                End If

                Dim Ip As Integer = I.IndexOf("""")
                ' With no inch mark, the inch part ends at a second feet mark, else at its end.
                If Ip < 0 Then Ip = I.IndexOf("'")
                If Ip < 0 Then Ip = I.Length

                I = I.Substring(0, Ip)

                ' The inch part goes back through ValX so fractions such as "6 1/2" are handled.
                xVal = Val(F) * 12 + ValX(I)

            ElseIf expression Like "*'*" Then
                xVal = Val(expression) * 12
                IsFeetInchFormat = True
            ElseIf expression Like "*""*" Then
                Dim I As String = expression.Substring(0, expression.IndexOf(""""c))
                xVal = ValX(I)
                IsFeetInchFormat = True
            ElseIf expression Like "* *" Then
                IsFeetInchFormat = True
                ' A whole number plus a fraction: "27 1/2" gives 27 + 1 / 2 = 27.5. A second part
                ' without "/" is ignored.
                Dim D() As String = expression.Split(" "c)
                xVal = Val(D(0))
                If D(1).Contains("/") Then
                    D = D(1).Split("/"c)
                    xVal += Val(D(0)) / Val(D(1))
                End If

            ElseIf expression Like "*/*" Then
                Dim D() As String = expression.Split("/"c)
                xVal = Val(D(0)) / Val(D(1))
                IsFeetInchFormat = True
            Else
                xVal = Val(expression)
            End If

            If IsNegative Then Return -xVal
            Return xVal

        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Shared Sub ExtractFeetInch(ByVal Length As String, ByRef feet As Double, ByRef inches As Double) 'extracts feet and inches from fromed lengths
        ' Length is in inches. 330.5 gives feet 27 and inches 6.5, because Mod keeps the fraction.
        feet = Fix(CDbl(Length) / 12)
        inches = CDbl(Length) Mod 12
    End Sub

    ''' <summary>
    ''' precision is the largest denominator allowed, and no3x also drops thirds, twelfths and
    ''' 24ths. Without StackUp, inches are rounded to 3 decimals, so 330.5 gives 27, ftSign, 6.5 and
    ''' InchSign.
    ''' </summary>
    Public Shared Function LengthToArchitecture(ByVal length As Double, Optional ByVal StackUp As Boolean = False, Optional ByVal NoFormat As Boolean = False, Optional ByVal precision As Integer = 12, Optional ByVal all_In_inches As Boolean = False, Optional ByVal no3x As Boolean = False) As String
        If Double.IsNaN(length) Then Return "not a number"
        Dim ft, inches As Double
        ft = 0 : inches = 0

        Dim LenS As String = ""
        Dim result As String = ""

        Dim showAsMinus As Boolean

        If length < 0 Then
            showAsMinus = True
            length = -length
        End If

        If all_In_inches Then
            inches = length
        Else
            ExtractFeetInch(length, ft, inches)
        End If

        If StackUp Then
            Dim dval As Double = inches - Fix(inches)

            Dim inch As Integer = CInt(Fix(inches))
            If inch = 0 Then
                LenS = ""
            Else
                LenS = inch.ToString
            End If

            ' Precision 0 rounds to the whole inch, and exactly 0.5 rounds down.
            If precision = 0 Then
                If dval > 0.5 Then
                    inch += 1
                    LenS = inch.ToString
                End If
                LenS += InchSign

            ElseIf dval > 0 Then
                Dim allowedFractions As New List(Of Object)

                ' The table starts at 0/1 and ends at 1/1. Every fraction between 0 and 1
                ' therefore falls between two kept entries, whatever precision filters out.
                Dim fractions As Integer(,) = {{0, 1}, {1, 2}, {1, 3}, {2, 3}, {1, 4}, {3, 4}, {1, 8}, {3, 8}, {5, 8}, {7, 8},
                                               {1, 12}, {5, 12}, {7, 12}, {11, 12},
                                               {1, 16}, {3, 16}, {5, 16}, {7, 16}, {9, 16}, {11, 16}, {13, 16}, {15, 16},
                                               {1, 24}, {5, 24}, {7, 24}, {11, 24}, {13, 24}, {17, 24}, {19, 24}, {23, 24},
                                               {1, 32}, {3, 32}, {5, 32}, {7, 32}, {9, 32}, {11, 32}, {13, 32}, {15, 32},
                                               {17, 32}, {19, 32}, {21, 32}, {23, 32}, {25, 32}, {27, 32}, {29, 32}, {31, 32},
                                               {1, 1}}

                Dim tableNumerator, tableDenominator As Integer
                For i As Integer = 0 To fractions.GetLength(0) - 1
                    tableNumerator = fractions(i, 0)
                    tableDenominator = fractions(i, 1)
                    'precision corresponds to the denominator max for the drawing
                    'The items in allowedFractions should therefore not have denominators larger than precision
                    If tableDenominator <= precision Then
                        ' if no3x, skip denominators that have 3 as a factor
                        If Not no3x OrElse tableDenominator Mod 3 <> 0 Then
                            allowedFractions.Add({tableNumerator, tableDenominator})
                        End If
                    End If
                Next

                ' Hook a comparison into the sort.
                allowedFractions.Sort(Function(fracA, fracB)
                                'fracA(0) = numerator
                                'fracA(1) = denominator
                                Dim xNum, xDen, yNum, yDen As Integer
                                xNum = fracA(0) : xDen = fracA(1)
                                yNum = fracB(0) : yDen = fracB(1)

                                Dim x, y As Double
                                x = xNum / xDen
                                y = yNum / yDen

                                If x > y Then
                                    Return 1
                                ElseIf x < y Then
                                    Return -1
                                Else
                                    ' If And only If the 2X fractions are equal
                                    Return 0
                                End If
                            End Function)

                Dim roundedNumerator, roundedDenominator As Integer
                roundedNumerator = 0
                roundedDenominator = 0


                ' The list is walked as adjacent pairs. nextIndex is declared without an initializer
                ' inside the loop, so in VB it keeps its value between passes and always indexes
                ' the item after thisFraction.
                For Each thisFraction In allowedFractions
                    Dim nextIndex As Integer
                    nextIndex += 1
                    If nextIndex = allowedFractions.Count Then Exit For

                    Dim lowerValue, upperValue As Double
                    Dim nextFraction = allowedFractions.Item(nextIndex)

                    Dim numerator As Integer = thisFraction(0) 'first item
                    Dim denominator As Integer = thisFraction(1) 'second item

                    'find values for 2x
                    Dim nextNumerator As Integer = nextFraction(0) 'first item
                    Dim nextDenominator As Integer = nextFraction(1) 'second item

                    lowerValue = numerator / denominator
                    upperValue = nextNumerator / nextDenominator

                    ' The first neighbour above dval decides. dval snaps to whichever of the pair
                    ' is nearer, and a tie goes to the lower one. With precision 16, 0.3 lies
                    ' between 1/4 and 5/16, so it becomes 5/16.
                    If dval < upperValue Then
                        If dval - lowerValue > upperValue - dval Then
                            'closer to next
                            dval = upperValue
                            roundedNumerator = nextNumerator
                            roundedDenominator = nextDenominator
                            Exit For
                        Else
                            'closer to found
                            dval = lowerValue
                            roundedNumerator = numerator
                            roundedDenominator = denominator
                            Exit For
                        End If
                    End If

                Next

                If dval = 0 Then
                    LenS = LenS + InchSign
                ElseIf dval = 1 Then ' if fraction rounded up to a whole inch
                    inch += 1
                    LenS = inch.ToString + InchSign
                Else
                    'reduced
                    LenS += " " + IIf(NoFormat, "", " ") + roundedNumerator.ToString + Slash + roundedDenominator.ToString + InchSign
                End If
                'remove leading " "
                If inch = 0 Then
                    ' With no whole inches, the spaces are trimmed so only the fraction shows.
                    LenS = LenS.TrimStart()
                End If
            Else
                LenS += InchSign
            End If
            ' A length that rounded to nothing clears inches, so the output below falls back
            ' to feet only or "0".
            If LenS = InchSign Then inches = 0
            ' Inches that rounded up to 12 make one more foot.
            If inch = 12 AndAlso Not all_In_inches Then
                ft += 1
                inches = 0
            End If

        Else ' if StackUp is false then decimal precision 3
            inches = Math.Round(inches, 3)
            LenS = inches.ToString + InchSign
        End If


        ' A zero inch part drops out, leaving feet and FeetSign. A length of zero prints "0"
        ' without a sign.
        If ft > 0 Then
            If inches > 0 Then
                result = IIf(showAsMinus, "-", "") + ft.ToString + ftSign + LenS
            Else
                result = IIf(showAsMinus, "-", "") + ft.ToString + FeetSign
            End If

        ElseIf inches > 0 Then
            result = IIf(showAsMinus, "-", "") + LenS

        Else
            result = "0"
        End If

        If StackUp Then
            If NoFormat Then
                Return result
            End If
            ' Only StackUp output with formatting gets line_Feed in front.
            Return line_Feed + result
        Else
            Return result
        End If

    End Function

    ''' <summary>
    ''' Returns Selected Path.
    ''' </summary>
    Public Shared Function OokiiBrowseFolder(presetPath As String, Optional Title As String = "", Optional Description As String = "", Optional ShowNewFolderButton As Boolean = False) As String
        Dim openFD As New Ookii.Dialogs.VistaFolderBrowserDialog

        Try
            ' A preset the dialog rejects is ignored, so the dialog still opens.
            openFD.SelectedPath = presetPath
        Catch

        End Try

        openFD.Description = Description

        ' A non-empty Title replaces Description and is shown as the dialog title.
        If Title <> "" Then
            openFD.UseDescriptionForTitle = True
            openFD.Description = Title
        End If

        openFD.ShowNewFolderButton = ShowNewFolderButton

        If openFD.ShowDialog() = DialogResult.OK Then
            Return openFD.SelectedPath
        End If

        Return ""
    End Function

    Public Shared Function ShowInfoNoticeBubble(Title As String, Message As String, Optional TimeOutInMilliSec As Integer = 3000, Optional ByRef ni As System.Windows.Forms.NotifyIcon = Nothing) As System.Windows.Forms.NotifyIcon
        '3000 = 3 seconds
        If ni Is Nothing Then ni = New System.Windows.Forms.NotifyIcon
        ni.Icon = Drawing.SystemIcons.Information
        ni.BalloonTipIcon = ToolTipIcon.Error 'big red error msg style
        ni.BalloonTipTitle = Title
        ni.BalloonTipText = Message
        ni.Visible = True

        ' With a timeout of 0, the icon is shown but no balloon appears.
        If TimeOutInMilliSec <> 0 Then ni.ShowBalloonTip(TimeOutInMilliSec)

        Return ni 'careful not to recreate for each dim'ed thread
    End Function

    Public Shared Sub ScrollToEnd(ByVal TB As TextBox)
        'scroll to end, text is added from top
        TB.SelectionStart = TB.Text.Length
        TB.ScrollToCaret()
    End Sub

    Public Shared Function CombineImage(ByVal Image1 As Drawing.Image, ByVal Image2 As Drawing.Image) As Drawing.Image
        If IsActivated = False Then Return Nothing
        ' Image1 must be a Bitmap. It is drawn on in place and returned, not copied.
        Dim bmImage1 As Bitmap = Image1 'ImageToCombineWitH
        Dim bmImage2 As Bitmap = Image2 'filler Image
        Dim iw, ih As Integer 'Loop variable for height and width

        Dim clp2 As Color
        For iw = 0 To Image1.Width - 1
            Try
                clp2 = bmImage2.GetPixel(iw, 0) 'check the row 0 pixel to see width of filler Image if error then out of bounds of the filler Image
            Catch ex As Exception
                Exit For ' Out of bound of the filler Image terminates this loop
            End Try
            For ih = 0 To Image1.Height - 1 'goes from 0 to max Image1's height
                Try
                    clp2 = bmImage2.GetPixel(iw, ih) 'get the pixel color from filler Image at this x,y value
                    ' Any non-zero alpha replaces the pixel outright, without blending.
                    If clp2.A <> 0 Then 'if the filler Image has a color we will replace this Images color
                        bmImage1.SetPixel(iw, ih, clp2) 'set pixel in this Image to color from filler
                    End If
                Catch ex As Exception
                    Exit For ' Out of bound of the filler Image terminates this loop
                End Try
            Next
        Next iw
        Return bmImage1

    End Function

    Public Shared Function FillImage(ByVal img As Drawing.Image, ByVal Width As Integer, ByVal Height As Integer, Optional ByVal filltopX As Integer = 0, Optional ByVal filltopY As Integer = 0, Optional ByVal fillWidth As Integer = 0, Optional ByVal fillHeight As Integer = 0) As Drawing.Image
        ' A zero fill size stretches img over the whole Width by Height canvas.
        If fillWidth = 0 Then fillWidth = Width
        If fillHeight = 0 Then fillHeight = Height
        Dim finalImage As New Bitmap(Width, Height)
        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(finalImage)
        Using (g)
            g.DrawImage(img, filltopX, filltopY, fillWidth, fillHeight)
        End Using
        Return finalImage
    End Function

    ''' <summary>
    ''' Takes seconds as integer, returns [hh:][mm'][ss"]
    ''' </summary>
    ''' <param name="seconds"></param>
    ''' <returns></returns>
    Public Shared Function TimeToString(ByVal seconds As Integer) As String
        Dim Hr As Integer = 0
        Dim min As Integer = 0

        Dim result As String = ""

        ' 3725 gives 1 hour, 2 minutes and 5 seconds, shown as 1:2'5". Minutes are not padded, and
        ' under a minute only seconds show.
        Dim S As Integer = seconds 'should not have minutes otherwise hour will be off
        Hr = S \ 3600 'find hour
        S -= Hr * 3600 'remove hour time
        min = S \ 60 ' find minutes
        S -= min * 60 ' remove minute time
        result = CStr(S) + """"

        If Hr > 0 Then
            result = CStr(Hr) + ":" + CStr(min) + "'" + result
        ElseIf min > 0 Then
            result = CStr(min) + "'" + result

        End If

        Return result

    End Function


End Class
End Namespace
