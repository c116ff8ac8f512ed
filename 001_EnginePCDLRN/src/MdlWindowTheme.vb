''' <summary>
''' Applies a light colour scheme and a logo to Windows Forms when they load. WindowTheme checks
''' LayoutOptionLight on the language object. When it is True, it sets the logo and paints the form
''' and its nested controls black on light grey, walking the control tree with ListControls.
''' Otherwise it only sets the logo and leaves all colours alone. Failures are written to the debug
''' file in the language object's FolderAlleUserSettings instead of being raised to the caller.
''' </summary>
Module MdlWindowTheme

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    ''' The WindowTheme function changes the theme depending on a log field.
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <param name="pb"></param>
    ''' <remarks>This function needs to be called when each form will be loading</remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 19.06.2020    2018006   New
    '''</history>
    ''' ------------------------------------------------------------------------------------------
    Public Sub WindowTheme(ByVal frm As Form, ByVal lngStr As License.MSGBoxComments_ApplicationInformations, Optional pb As PictureBox = Nothing)
        Try
            ' In both branches a PictureLogo supplied by the caller takes priority. Only when it
            ' is Nothing does a bundled resource fill in, with a different resource for light and
            ' non-light layouts; without a PictureBox, no logo is set at all.
            If lngStr.LayoutOptionLight = True Then
                If pb IsNot Nothing Then
                    If Not lngStr.PictureLogo Is Nothing = True Then
                        pb.BackgroundImage = lngStr.PictureLogo
                    Else
                        pb.BackgroundImage = My.Resources.Hexagon_MI_RGB_hires_VB6
                    End If
                End If
                Dim foreColor As Color = Color.Black
                Dim backColor As Color = Color.FromArgb(240, 240, 240)
                frm.BackColor = backColor

                ' ListControls returns every descendant of the form, not only its direct children,
                ' so this loop by itself already reaches each control in the tree.
                For Each ctrl As Control In ListControls(frm)

                    ctrl.ForeColor = foreColor
                    ctrl.BackColor = backColor

                    If ctrl.HasChildren Then

                        For Each childCtrl As Control In ListControls(ctrl)

                            childCtrl.ForeColor = foreColor
                            childCtrl.BackColor = backColor

                            If childCtrl.HasChildren Then

                                For Each childChildCtrl As Control In ListControls(childCtrl)

                                    childChildCtrl.ForeColor = foreColor
                                    childChildCtrl.BackColor = backColor

                                    If childChildCtrl.HasChildren Then

                                        For Each setCtrl As Control In ListControls(childChildCtrl)

                                            setCtrl.ForeColor = foreColor
                                            setCtrl.BackColor = backColor

                                            If setCtrl.HasChildren Then

                                                For Each lastCtrl As Control In ListControls(setCtrl)

                                                    lastCtrl.ForeColor = foreColor
                                                    lastCtrl.BackColor = backColor

                                                Next

                                            End If

                                        Next

                                    End If

                                Next

                            End If

                        Next

                    End If

                Next

            Else
                ' The non-light layout changes nothing but the logo, so controls keep the colours
                ' set in the designer or by an earlier call.
                If pb IsNot Nothing Then
                    If Not lngStr.PictureLogo Is Nothing = True Then
                        pb.BackgroundImage = lngStr.PictureLogo
                    Else
                        pb.BackgroundImage = My.Resources.Hexagon_MI_RGB_hires
                    End If
                End If
            End If

        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, lngStr.FolderAlleUserSettings, True)
        End Try
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    ''' The ListControls function finds all child controls recursively.
    ''' </summary>
    ''' <param name="parentControl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 19.06.2020    2018006   New
    '''</history>
    ''' ------------------------------------------------------------------------------------------
    Friend Function ListControls(ByVal parentControl As Control) As IEnumerable(Of Control)
        ' Builds a lazy sequence that lists the direct children first, then each child's whole
        ' subtree in turn through recursion. For a form holding panel P, which contains button B,
        ' followed by label L, the order is P, L, B. A control without children yields an empty
        ' sequence, which ends the recursion.
        Dim controlControls = parentControl.Controls.Cast(Of Control)()
        Return controlControls.Concat(controlControls.
            SelectMany(AddressOf ListControls))
    End Function

End Module
