' Builds the plan-view background grid for a viewport as up to five OpenGL display lists, one per
' grid level, each level spaced GRID_BOLD_SIZE.Z times wider than the one before. DrawGrid finds
' the world point under the centre of the active GL control and snaps it to the current level's
' spacing. From that anchor it emits points or lines outward in four quadrants. One factor, azz,
' decides which levels are rebuilt: the finest needs azz above 5, the coarsest only above 0.01.
' The lists are compiled here and not executed, so they appear only when called with glCallList.
Option Strict Off
Option Explicit On
Imports Tao.OpenGl
Imports ObjLib

Namespace App

    Partial Module CanvasDrawing

        ''' <summary>
        ''' Each level follows the same pattern. It sets the step, snaps the anchor, sets the extent
        ''' to twice w.ScreenRect on each side, then recompiles a fixed list id from -430000 to
        ''' -430004. It then fills that list with either GL_POINTS or GL_LINES.
        ''' </summary>
        Sub DrawGrid(ByVal w As ViewPortStructure)

            ' Lighting is switched off before the early exits below, so it stays off after the
            ' call even in views where no grid is drawn.
            Gl.glDisable(Gl.GL_LIGHTING)

            ' ScreenRectHesapla(w) is called before any other step, ahead of every read of
            ' w.ScreenRect used for grid extents.
            RibbonSetup.MainForm.ScreenRectHesapla(w)

            ' Only the PLAN view gets a grid, and only while the GRID switch is on. In every other
            ' case no list is touched and each keeps whatever it last held.
            If w.View <> ViewPortName.PLAN Then Exit Sub
            If Not RibbonSetup.MainForm.GRID Then Exit Sub

            Dim a As Integer
            Dim mp As Vector
            Dim stepx As Double, stepy As Double

            ' The anchor is the world point under the middle of the active GL control, so the grid
            ' is centred on what is visible rather than on the world origin.
            mp = PickWorldPoint(RibbonSetup.MainForm.ActiveGlControl.Width / 2, RibbonSetup.MainForm.ActiveGlControl.Height / 2, w)

            ' ÖNCE BÜYÜK IZGARA


            stepx = RibbonSetup.MainForm.GRID_BOLD_SIZE.X * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z
            ' The bold step is GRID_BOLD_SIZE.X or .Y times .Z. For example, a size of (1, 1, 5)
            ' gives a fine spacing of 1 and a bold spacing of 5.
            stepy = RibbonSetup.MainForm.GRID_BOLD_SIZE.Y * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z

            ' Assigning the Double quotient to the Integer a rounds it to the nearest whole
            ' number, so the next line snaps the anchor to the nearest multiple of the step. For
            ' example, 12.6 / 5 = 2.52, which rounds to 3, giving an anchor X of 15. A zero step,
            ' or a quotient outside the Integer range, cannot be converted to a.
            a = mp.X / stepx
            mp.X = a * stepx

            a = mp.Y / stepy
            mp.Y = a * stepy

            ' IZGARA KUTUCUKLARININ EKRANDA AKS OLARAK GÖRÜNÜN YÜKSEKLİKLERİ
            Dim azz As Double
            ' azz grows with the viewport's X scale and with the bold multiplier Z. Each level
            ' below is built only when azz passes its own threshold (5, 3, 1, 0.1, 0.01). For
            ' example, with azz = 2 only the third, fourth and fifth levels are rebuilt.
            azz = w.ScaleFactor.X * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z

            ' The finest level, spaced at GRID_BOLD_SIZE.X and .Y, is drawn only when azz is above
            ' 5. Its anchor is snapped to the bold step, so its points and lines line up with the
            ' bold grid.
            If azz > 5 Then

                Dim p11 As New Vector(mp.X, mp.Y, 0)
                Dim rw As Double, rh As Double, x As Double, y As Double

                ' The grid reaches twice the ScreenRect width and height on each side of the
                ' anchor. This keeps it covering the view even though the anchor is rounded away
                ' from the true centre.
                rw = w.ScreenRect.Width * 2
                rh = w.ScreenRect.Height * 2


                ' The old list is deleted and the id recompiled, so each call replaces that
                ' level's content. GL_COMPILE only records the commands below and draws nothing
                ' yet.
                Gl.glDeleteLists(-430000, 1)
                Gl.glNewList(-430000, Gl.GL_COMPILE)

                ' GRID_TYPE 0 draws the fine grid as single-pixel points. A value of 1 draws it as
                ' lines. Any other value leaves the list compiled but empty.
                If RibbonSetup.MainForm.GRID_TYPE = 0 Then

                    Gl.glPointSize(1)

                    Gl.glBegin(Gl.GL_POINTS)
                    ' The four nested loops cover the upper-left, upper-right, lower-left and
                    ' lower-right quadrants in turn, each starting at the anchor. Vertices on the
                    ' anchor's row and column are therefore emitted more than once. The sizes must
                    ' be positive for the negative and positive steps to walk outward.
                    For x = p11.X To p11.X - rw Step -RibbonSetup.MainForm.GRID_BOLD_SIZE.X
                        For y = p11.Y To p11.Y + rh Step RibbonSetup.MainForm.GRID_BOLD_SIZE.Y
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    ' Upper-right quadrant: x increases and y increases from the anchor.
                    For x = p11.X To p11.X + rw Step RibbonSetup.MainForm.GRID_BOLD_SIZE.X
                        For y = p11.Y To p11.Y + rh Step RibbonSetup.MainForm.GRID_BOLD_SIZE.Y
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    ' Lower-left quadrant: both x and y decrease from the anchor.
                    For x = p11.X To p11.X - rw Step -RibbonSetup.MainForm.GRID_BOLD_SIZE.X
                        For y = p11.Y To p11.Y - rh Step -RibbonSetup.MainForm.GRID_BOLD_SIZE.Y
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    ' Lower-right quadrant: x increases while y decreases.
                    For x = p11.X To p11.X + rw Step RibbonSetup.MainForm.GRID_BOLD_SIZE.X
                        For y = p11.Y To p11.Y - rh Step -RibbonSetup.MainForm.GRID_BOLD_SIZE.Y
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    Gl.glEnd()


                End If


                ' In line mode each vertical line spans the full height from p11.Y - rh to p11.Y +
                ' rh, and each horizontal line spans the full width. Only two loops per direction
                ' are needed, rather than four quadrants.
                If RibbonSetup.MainForm.GRID_TYPE = 1 Then


                    Gl.glLineWidth(1)

                    Gl.glBegin(Gl.GL_LINES)


                    ' DİKEY ÇİZGİLER
                    For x = p11.X To p11.X - rw Step -RibbonSetup.MainForm.GRID_BOLD_SIZE.X
                        ' Each pair of vertices makes one vertical segment. The line through the
                        ' anchor X is produced by both loops.
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next


                    For x = p11.X To p11.X + rw Step RibbonSetup.MainForm.GRID_BOLD_SIZE.X
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next

                    ' YATAY ÇİZGİLER

                    For x = p11.Y To p11.Y - rh Step -RibbonSetup.MainForm.GRID_BOLD_SIZE.Y
                        ' The loop variable x holds a Y coordinate here; each pair makes one
                        ' full-width horizontal segment.
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next


                    For x = p11.Y To p11.Y + rh Step RibbonSetup.MainForm.GRID_BOLD_SIZE.Y
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next


                    Gl.glEnd()


                End If

                ' Closes list -430000. The three remaining levels must each open and close their
                ' own list, since GL display lists cannot be nested.
                Gl.glEndList()

            End If


            ' IZGARA KUTUCUKLARININ EKRANDA AKS OLARAK GÖRÜNÜŞ YÜKSEKLİKLERİ
            If azz > 3 Then

                ' The second level uses the bold step (stepx, stepy) computed above and the anchor
                ' already snapped to it. It is built when azz is above 3.
                Dim p11 As New Vector(mp.X, mp.Y, 0)
                Dim rw As Double, rh As Double, x As Double, y As Double

                rw = w.ScreenRect.Width * 2
                rh = w.ScreenRect.Height * 2


                ' List -430001 holds the bold grid. From here on, point or line style follows
                ' GRID_BOLD_TYPE rather than GRID_TYPE.
                Gl.glDeleteLists(-430001, 1)
                Gl.glNewList(-430001, Gl.GL_COMPILE)

                If RibbonSetup.MainForm.GRID_BOLD_TYPE = 0 Then

                    ' Bold points become 2 pixels once azz reaches 20 or more, so they stand out
                    ' when the grid is spread wide.
                    If azz < 20 Then
                        Gl.glPointSize(1)
                    Else
                        Gl.glPointSize(2)
                    End If

                    Gl.glBegin(Gl.GL_POINTS)
                    For x = p11.X To p11.X - rw Step -stepx
                        For y = p11.Y To p11.Y + rh Step stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    For x = p11.X To p11.X + rw Step stepx
                        For y = p11.Y To p11.Y + rh Step stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    For x = p11.X To p11.X - rw Step -stepx
                        For y = p11.Y To p11.Y - rh Step -stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    For x = p11.X To p11.X + rw Step stepx
                        For y = p11.Y To p11.Y - rh Step -stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    Gl.glEnd()


                End If

                ' Same line layout as the fine grid, but spaced at the bold step.
                If RibbonSetup.MainForm.GRID_BOLD_TYPE = 1 Then


                    Gl.glLineWidth(1)

                    Gl.glBegin(Gl.GL_LINES)


                    ' DİKEY ÇİZGİLER
                    For x = p11.X To p11.X - rw Step -stepx
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next


                    For x = p11.X To p11.X + rw Step stepx
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next

                    ' YATAY ÇİZGİLER

                    For x = p11.Y To p11.Y - rh Step -stepy
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next


                    For x = p11.Y To p11.Y + rh Step stepy
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next


                    Gl.glEnd()


                End If

                Gl.glEndList()

            End If


            ' ÜÇÜNCÜ IZGARA

            If azz > 1 Then

                ' The third level's step is Z times the bold step. For example, with size (1, 1,
                ' 5) the spacing is 25.
                stepx = RibbonSetup.MainForm.GRID_BOLD_SIZE.X * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z
                stepy = RibbonSetup.MainForm.GRID_BOLD_SIZE.Y * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z


                ' The anchor is re-snapped starting from its already snapped value. Continuing the
                ' example, 15 / 25 = 0.6 rounds to 1, giving an anchor X of 25.
                a = mp.X / stepx
                mp.X = a * stepx

                a = mp.Y / stepy
                mp.Y = a * stepy


                Dim p11 As New Vector(mp.X, mp.Y, 0)
                Dim rw As Double, rh As Double, x As Double, y As Double

                rw = w.ScreenRect.Width * 2
                rh = w.ScreenRect.Height * 2

                ' List -430002 holds the third level and is rebuilt only while azz is above 1.
                Gl.glDeleteLists(-430002, 1)
                Gl.glNewList(-430002, Gl.GL_COMPILE)

                If RibbonSetup.MainForm.GRID_BOLD_TYPE = 0 Then

                    ' Points here switch to 2 pixels above an azz of 2.5, a lower cut-off than the
                    ' bold level's 20, because this level's spacing is wider.
                    If azz <= 2.5 Then Gl.glPointSize(1) Else Gl.glPointSize(2)

                    Gl.glBegin(Gl.GL_POINTS)
                    For x = p11.X To p11.X - rw Step -stepx
                        For y = p11.Y To p11.Y + rh Step stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    For x = p11.X To p11.X + rw Step stepx
                        For y = p11.Y To p11.Y + rh Step stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    For x = p11.X To p11.X - rw Step -stepx
                        For y = p11.Y To p11.Y - rh Step -stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    For x = p11.X To p11.X + rw Step stepx
                        For y = p11.Y To p11.Y - rh Step -stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    Gl.glEnd()


                End If

                ' Line form of the third level, using the Z-squared step for both directions.
                If RibbonSetup.MainForm.GRID_BOLD_TYPE = 1 Then


                    Gl.glLineWidth(1)

                    Gl.glBegin(Gl.GL_LINES)


                    ' DİKEY ÇİZGİLER
                    For x = p11.X To p11.X - rw Step -stepx
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next


                    For x = p11.X To p11.X + rw Step stepx
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next

                    ' YATAY ÇİZGİLER

                    For x = p11.Y To p11.Y - rh Step -stepy
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next


                    For x = p11.Y To p11.Y + rh Step stepy
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next

                    Gl.glEnd()


                End If

                Gl.glEndList()


            End If

            ' DÖRDÜNCÜ IZGARA

            If azz > 0.1 Then

                ' The fourth level multiplies the bold size by Z three times. With size (1, 1, 5)
                ' the spacing is 125.
                stepx = RibbonSetup.MainForm.GRID_BOLD_SIZE.X * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z
                stepy = RibbonSetup.MainForm.GRID_BOLD_SIZE.Y * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z


                ' Continuing the example, 25 / 125 = 0.2 rounds to 0, so the fourth level's anchor
                ' X becomes 0.
                a = mp.X / stepx
                mp.X = a * stepx

                a = mp.Y / stepy
                mp.Y = a * stepy


                Dim p11 As New Vector(mp.X, mp.Y, 0)
                Dim rw As Double, rh As Double, x As Double, y As Double

                rw = w.ScreenRect.Width * 2
                rh = w.ScreenRect.Height * 2

                ' List -430003 holds the fourth level.
                Gl.glDeleteLists(-430003, 1)
                Gl.glNewList(-430003, Gl.GL_COMPILE)

                If RibbonSetup.MainForm.GRID_BOLD_TYPE = 0 Then

                    ' The fourth level reuses the 2.5 point-size cut-off. Since this branch needs
                    ' azz above 0.1, points here can be 1 or 2 pixels depending on the zoom.
                    If azz <= 2.5 Then Gl.glPointSize(1) Else Gl.glPointSize(2)

                    Gl.glBegin(Gl.GL_POINTS)
                    For x = p11.X To p11.X - rw Step -stepx
                        For y = p11.Y To p11.Y + rh Step stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    For x = p11.X To p11.X + rw Step stepx
                        For y = p11.Y To p11.Y + rh Step stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    For x = p11.X To p11.X - rw Step -stepx
                        For y = p11.Y To p11.Y - rh Step -stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    For x = p11.X To p11.X + rw Step stepx
                        For y = p11.Y To p11.Y - rh Step -stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    Gl.glEnd()


                End If

                ' Line form of the fourth level.
                If RibbonSetup.MainForm.GRID_BOLD_TYPE = 1 Then


                    Gl.glLineWidth(1)

                    Gl.glBegin(Gl.GL_LINES)


                    ' DİKEY ÇİZGİLER
                    For x = p11.X To p11.X - rw Step -stepx
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next


                    For x = p11.X To p11.X + rw Step stepx
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next

                    ' YATAY ÇİZGİLER

                    For x = p11.Y To p11.Y - rh Step -stepy
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next


                    For x = p11.Y To p11.Y + rh Step stepy
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next


                    Gl.glEnd()


                End If

                Gl.glEndList()

            End If


            ' BEŞİNCİ IZGARA

            If azz > 0.01 Then

                ' The fifth and coarsest level multiplies the bold size by Z four times. It is the
                ' only level still built when azz is as small as 0.01.
                stepx = RibbonSetup.MainForm.GRID_BOLD_SIZE.X * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z
                stepy = RibbonSetup.MainForm.GRID_BOLD_SIZE.Y * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z


                ' Re-snapping here can overflow the Integer a sooner than at the finer levels,
                ' because the step is largest.
                a = mp.X / stepx
                mp.X = a * stepx

                a = mp.Y / stepy
                mp.Y = a * stepy


                Dim p11 As New Vector(mp.X, mp.Y, 0)
                Dim rw As Double, rh As Double, x As Double, y As Double

                rw = w.ScreenRect.Width * 2
                rh = w.ScreenRect.Height * 2

                ' List -430004 holds the fifth level.
                Gl.glDeleteLists(-430004, 1)
                Gl.glNewList(-430004, Gl.GL_COMPILE)

                If RibbonSetup.MainForm.GRID_BOLD_TYPE = 0 Then

                    ' Fifth-level points are 1 pixel below an azz of 1 and 2 pixels from 1 upward.
                    If azz < 1 Then Gl.glPointSize(1) Else Gl.glPointSize(2)


                    Gl.glBegin(Gl.GL_POINTS)
                    For x = p11.X To p11.X - rw Step -stepx
                        For y = p11.Y To p11.Y + rh Step stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    For x = p11.X To p11.X + rw Step stepx
                        For y = p11.Y To p11.Y + rh Step stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next


                    For x = p11.X To p11.X - rw Step -stepx
                        For y = p11.Y To p11.Y - rh Step -stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    For x = p11.X To p11.X + rw Step stepx
                        For y = p11.Y To p11.Y - rh Step -stepy
                            Gl.glVertex2d(x, y)
                        Next
                    Next

                    Gl.glEnd()


                End If

                ' Line form of the fifth level, spaced at the Z-to-the-fourth step.
                If RibbonSetup.MainForm.GRID_BOLD_TYPE = 1 Then


                    Gl.glLineWidth(1)

                    Gl.glBegin(Gl.GL_LINES)


                    ' DİKEY ÇİZGİLER
                    For x = p11.X To p11.X - rw Step -stepx
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next


                    For x = p11.X To p11.X + rw Step stepx
                        Gl.glVertex2d(x, p11.Y - rh)
                        Gl.glVertex2d(x, p11.Y + rh)
                    Next

                    ' YATAY ÇİZGİLER

                    For x = p11.Y To p11.Y - rh Step -stepy
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next


                    For x = p11.Y To p11.Y + rh Step stepy
                        Gl.glVertex2d(p11.X - rw, x)
                        Gl.glVertex2d(p11.X + rw, x)
                    Next


                    Gl.glEnd()


                End If

                ' Closes the last list. A level whose threshold was not met this call keeps the
                ' content it was last compiled with.
                Gl.glEndList()

            End If
        End Sub

    End Module

End Namespace
