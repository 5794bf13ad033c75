' Records drawing edits as EventItem entries in the active page's UndoRedoCollection, and later
' replays them backwards or forwards. Ekle and Ekle3d build an entry from the edited entity and
' the change data, key it by a running counter, tag it with a level number in No, and set the
' page's UndoRedoDuzey to SiraNo. Undo and redo walk the whole collection and act only on entries
' whose No equals UndoRedoDuzey. For each such entry they recover the entity from its stored
' GCHandle and apply the recorded change with the opposite or the same sign. Neither replay method
' changes UndoRedoDuzey, so the level must be moved between calls, and both end by refreshing the
' drawing list and the view.
Option Compare Text

Imports System.Runtime.InteropServices
Imports App
Imports App.Resources
Imports ObjLib
Namespace AlnoRen
''' <summary>
''' Holds only the counters used while recording. The history itself lives on
''' RibbonSetup.MainForm.activePage, so entries always go to whichever page is active when a record
''' or replay runs.
''' </summary>
Public Class UndoRedo

    ''' <summary>
    ''' Level number that Ekle and Ekle3d write into the page's UndoRedoDuzey after each record.
    ''' Ekle only reads it, so callers set it before recording; Ekle3d may raise it to one above the
    ''' current level when it discards entries.
    ''' </summary>
    Public SiraNo As Integer

    ''' <summary>
    ''' Running counter used as each entry's dictionary key and as its index field. It is
    ''' incremented before every add, so the first entry of an instance gets key "1"; nothing in
    ''' this class resets it.
    ''' </summary>
    Private IndexCounter As Integer
    ''' <summary>
    ''' Records one 2D change. Objec0 is read late-bound through StringTable property names for its
    ''' type, layer and ID, while Degisen and RefPt carry the change, and which fields they fill
    ''' depends on Event1 as the cases below show. eventNo becomes the entry's No, the level that
    ''' Undo and redo match against.
    ''' </summary>
    Sub Ekle(ByVal Objec0 As Object, ByVal Degisen As Object, ByVal RefPt As Vector, ByVal Event1 As UndoRedoEvent, ByVal eventNo As Integer)

        ' When the page has no history collection nothing is recorded, and neither the modified
        ' flag nor the undo button changes.
        If Not RibbonSetup.MainForm.activePage.UndoRedoCollection Is Nothing Then
            Try
                Dim ei As New EventItem
                ' Set before the entry is built, so the drawing counts as modified even if
                ' building or adding the entry then throws.
                RibbonSetup.MainForm.DegisiklikVar = True

                ' Incremented before the Select so that the key added below and ei.index hold the
                ' same number.
                IndexCounter += 1
                ' Every case copies eventNo, the event and the three late-bound identity values;
                ' the cases differ only in where Degisen and RefPt are placed and which of Angle,
                ' GripNo and RefPt are set.
                Select Case Event1
                    Case UndoRedoEvent.LayerDegisti
                        ei.No = eventNo
                        ei.EventType = Event1
                        ' These reads use member names from StringTable through CallByName, so
                        ' Objec0 can be any object that exposes them; a missing member raises an
                        ' exception that ends in the Catch below without adding an entry.
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ' Undo and redo later turn ObjeID back into the entity with
                        ' GCHandle.FromIntPtr, so the value read here must be the IntPtr of a
                        ' GCHandle whose target is this entity.
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ' Degisen is the layer redo moves the entity to, while DegisenObje2, read
                        ' from Objec0 at recording time, is the layer Undo restores.
                        ei.DegisenObje = Degisen
                        ei.DegisenObje2 = CallByName(Objec0, StringTable.GetString821(), CallType.Get)
                        ei.Angle = 0.0
                        ei.GripNo = 0
                        ei.index = IndexCounter

                    Case UndoRedoEvent.AttributeChange
                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ei.DegisenObje = Degisen
                        ' Only the X component of RefPt is kept, stored in Angle; its Y and Z are
                        ' dropped.
                        ei.Angle = RefPt.X
                        ei.GripNo = 0
                        ei.index = IndexCounter


                    Case UndoRedoEvent.ByBlock
                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ' For ByBlock the replay methods read DegisenObje as a selector, 1 for the
                        ' arc's start angle and 2 for its end angle, and Angle as the amount to
                        ' subtract or add.
                        ei.DegisenObje = Degisen
                        ei.Angle = RefPt.X
                        ei.GripNo = 0
                        ei.index = IndexCounter


                    Case UndoRedoEvent.BlockozetByInsert
                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ' DegisenObje is expected to be a PolyLineObj holding the other point set;
                        ' Undo and redo exchange its points with those of the entity.
                        ei.DegisenObje = Degisen
                        ei.GripNo = 0
                        ei.index = IndexCounter


                    Case UndoRedoEvent.BlockyapByInsert
                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ' DegisenObje must expose the late-bound center, angle and radius members
                        ' that the replay methods exchange with the arc's own values.
                        ei.DegisenObje = Degisen
                        ei.GripNo = 0
                        ei.index = IndexCounter


                    Case UndoRedoEvent.GripDegisti  'grip değiştiğinde kaysedilebilmesi için

                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ' The roles swap here: RefPt, the displacement the grip moved by, goes
                        ' into DegisenObje and Degisen becomes the grip number, so Undo subtracts
                        ' that vector from the chosen grip and redo adds it.
                        ei.DegisenObje = RefPt
                        ei.GripNo = Degisen
                        ei.index = IndexCounter

                    Case UndoRedoEvent.MirrorMove   'ayna çizgisi değiştiğinde kaysedilebilmesi için

                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ' Both the reference point and Degisen are kept so they can be handed to
                        ' MirrorEnd on replay.
                        ei.RefPt = RefPt
                        ei.DegisenObje = Degisen
                        ei.index = IndexCounter

                    Case UndoRedoEvent.RotateMove   'döndürme RefPt değiştiğinde kaysedilebilmesi için

                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ei.RefPt = RefPt
                        ' Degisen is the rotation angle; Undo turns by its negative about the Z
                        ' axis through RefPt and redo by the angle itself.
                        ei.Angle = Degisen
                        ei.index = IndexCounter

                    Case UndoRedoEvent.ScaleMove 'Ölçek RefPt değiştiğinde kaysedilebilmesi için

                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ei.RefPt = RefPt
                        ' Degisen is the scale factor; Undo scales by its reciprocal on all three
                        ' axes, so a factor of 2 is reversed with 0.5.
                        ei.Angle = Degisen
                        ei.index = IndexCounter

                    Case UndoRedoEvent.Eklendi, UndoRedoEvent.Silindi
                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ' The entity itself is kept in DegisenObje. On replay only its handle is
                        ' added to or removed from its layer's CollectionEntities, and the entity
                        ' is found again through its GCHandle.
                        ei.DegisenObje = Objec0
                        ei.index = IndexCounter


                    Case UndoRedoEvent.TasindiRefPt, UndoRedoEvent.DegistiGrip, UndoRedoEvent.DegistiRefpt, UndoRedoEvent.TasindiScalee, UndoRedoEvent.TasindiRefPt3d, UndoRedoEvent.TasindiAngle
                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ' These six events share one record shape with Degisen as the delta. On
                        ' replay TasindiRefPt moves the entity by the delta's components,
                        ' DegistiGrip and DegistiRefpt shift a Line's start or end, TasindiScalee
                        ' a RayLine's end, TasindiRefPt3d a ConstLine's end, and TasindiAngle
                        ' changes a Circle's radius.
                        ei.DegisenObje = Degisen
                        ei.index = IndexCounter

                    Case UndoRedoEvent.Offset
                        ei.No = eventNo
                        ei.EventType = Event1
                        ei.ObjeType = CallByName(Objec0, StringTable.GetString844(), CallType.Get)
                        ei.ObjeLayer = CallByName(Objec0, StringTable.GetString806(), CallType.Get)
                        ei.ObjeID = CallByName(Objec0, StringTable.GetString820(), CallType.Get)
                        ei.DegisenObje = Degisen
                        ' For an ellipse, RefPt is the vector added to the major axis and Degisen
                        ' the factor applied to the axis ratio; Undo subtracts and divides, redo
                        ' adds and multiplies.
                        ei.RefPt = RefPt
                        ei.index = IndexCounter

                End Select
                ' The key is the counter as text and equals ei.index, which is what lets Ekle3d
                ' remove an entry by ei1.index.ToString. An event with no matching case is still
                ' added, holding only the fields EventItem starts with.
                RibbonSetup.MainForm.activePage.UndoRedoCollection.Add(IndexCounter.ToString, ei)

                ' The page level comes from SiraNo, not from eventNo, so if the two differ the
                ' replay methods act on the SiraNo level rather than on this entry's No.
                RibbonSetup.MainForm.activePage.UndoRedoDuzey = SiraNo

                ' The undo button is enabled only when at least one entry exists and the level is
                ' above zero; nothing in this method disables it.
                If RibbonSetup.MainForm.activePage.UndoRedoCollection.Values.Count > 0 Then
                    If RibbonSetup.MainForm.activePage.UndoRedoDuzey > 0 Then
                        My.Forms.MainScreen.UndoButton.Enabled = True

                    End If
                End If


            Catch ex As Exception
                ' Any failure, such as a CallByName member that does not exist, shows its message;
                ' if it happens before Add, this change is not recorded.
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Records a change to a Solid3d, reading its Type, Layer and Handle directly instead of
    ''' through CallByName. It takes a second value and reference point for rotations, and before
    ''' adding it discards every entry above the current level.
    ''' </summary>
    Sub Ekle3d(ByVal Objec0 As Solid3d, ByVal Degisen As Object, ByVal RefPt As Vector, ByVal Degisen2 As Object, ByVal RefPt2 As Vector, ByVal Event1 As UndoRedoEvent, ByVal eventNo As Integer)

        ' Unlike Ekle there is no check for a missing history collection; in that case the loop
        ' raises an exception and only the message box results.
        Try
            Dim ei As New EventItem
            RibbonSetup.MainForm.DegisiklikVar = True

            ' The loop runs over a ToList copy, so removing entries inside it does not alter the
            ' collection being enumerated.
            For Each ei1 As EventItem In RibbonSetup.MainForm.activePage.UndoRedoCollection.Values.ToList()

                ' Entries above the current level are the redo steps left behind after Undo
                ' stepped back, and recording a new change discards them. Example: at level 3 with
                ' entries numbered 4 and 5, both are removed and the new entry is numbered 4.
                If ei1.No > RibbonSetup.MainForm.activePage.UndoRedoDuzey Then

                    RibbonSetup.MainForm.activePage.UndoRedoCollection.Remove(ei1.index.ToString)
                    ' These are set only when something is removed, so with nothing above the
                    ' level the caller's eventNo and SiraNo stay as passed.
                    SiraNo = RibbonSetup.MainForm.activePage.UndoRedoDuzey + 1
                    eventNo = SiraNo

                End If
            Next
            ' Incremented after the pruning, and since the counter only grows, a new key never
            ' repeats one this instance has already issued.
            IndexCounter += 1
            Select Case Event1
                Case UndoRedoEvent.RotateMove
                    ei.No = eventNo
                    ei.EventType = Event1
                    ei.ObjeType = Objec0.Type
                    ei.ObjeLayer = Objec0.Layer
                    ei.ObjeID = Objec0.Handle
                    ' A rotated solid keeps two angle and reference point pairs, in Angle and
                    ' RefPt and in Angle2 and RefPt2.
                    ei.Angle = Degisen
                    ei.RefPt = RefPt
                    ei.Angle2 = Degisen2
                    ei.RefPt2 = RefPt2
                    ei.index = IndexCounter

                Case UndoRedoEvent.Eklendi, UndoRedoEvent.Silindi

                    ei.No = eventNo
                    ei.EventType = Event1
                    ei.ObjeType = Objec0.Type
                    ei.ObjeLayer = Objec0.Layer
                    ei.ObjeID = Objec0.Handle
                    ' The solid itself is kept so that replay can put its handle back into or take
                    ' it out of its layer's list.
                    ei.DegisenObje = Objec0
                    ei.index = IndexCounter

                Case UndoRedoEvent.TasindiRefPt, UndoRedoEvent.DegistiGrip, UndoRedoEvent.DegistiRefpt, UndoRedoEvent.TasindiScalee, UndoRedoEvent.TasindiRefPt3d, UndoRedoEvent.TasindiAngle
                    ei.No = eventNo
                    ei.EventType = Event1
                    ei.ObjeType = Objec0.Type
                    ei.ObjeLayer = Objec0.Layer
                    ei.ObjeID = Objec0.Handle
                    ei.DegisenObje = Degisen
                    ei.index = IndexCounter

            End Select
            ' Same key scheme as Ekle: the counter as text, equal to ei.index.
            RibbonSetup.MainForm.activePage.UndoRedoCollection.Add(IndexCounter.ToString, ei)

            ' As in Ekle, the page level becomes SiraNo, which the pruning above may have set to
            ' one above the old level.
            RibbonSetup.MainForm.activePage.UndoRedoDuzey = SiraNo

            ' Same rule as Ekle for enabling the undo button: at least one entry and a level above
            ' zero.
            If RibbonSetup.MainForm.activePage.UndoRedoCollection.Count > 0 Then

                If RibbonSetup.MainForm.activePage.UndoRedoDuzey > 0 Then
                    My.Forms.MainScreen.UndoButton.Enabled = True

                End If
            End If

        Catch ex As Exception
            ' An exception anywhere, including during pruning, shows its message; entries already
            ' removed stay removed.
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Applies the inverse of every entry at the current level. An exception stops the remaining
    ''' entries of that level and shows its message, but the view is still refreshed afterwards.
    ''' </summary>
    Sub Undo()
        Try
            ' Marks the drawing modified and clears SecimGrips before any geometry changes.
            RibbonSetup.MainForm.DegisiklikVar = True
            RibbonSetup.MainForm.SecimGrips.Clear()

            Dim EventCof As Integer = 0
            ' Every entry is scanned but only those at the current level are applied, so one level
            ' can undo several entries, one per affected entity, in the collection's enumeration
            ' order.
            For Each ei As EventItem In RibbonSetup.MainForm.activePage.UndoRedoCollection.Values
                EventCof += 1
                If ei.No = RibbonSetup.MainForm.activePage.UndoRedoDuzey Then

                    ' ObjeID holds the IntPtr of a GCHandle; FromIntPtr recovers the handle and
                    ' its Target is the entity, which is how an entity removed from every layer
                    ' list can still be reached.
                    Dim ent1 As GCHandle = GCHandle.FromIntPtr(ei.ObjeID)
                    Dim Ent0 As Entity = DirectCast(ent1.Target, Entity)
                    Select Case ei.EventType
                        Case UndoRedoEvent.LayerDegisti

                            ' Removal uses the current layer, so it must come before _Layer is
                            ' reassigned; the handle is then added to the list of the restored
                            ' layer, which is DegisenObje2 from recording time.
                            Ent0._Layer.CollectionEntities.Remove(Ent0.Handle)
                            Ent0._Layer = CType(ei.DegisenObje2, Layers)
                            Ent0.regen()
                            Ent0._Layer.CollectionEntities.Add(Ent0.Handle)

                        Case UndoRedoEvent.Offset
                            ' The minor axis length, Ratio times the major axis length, is held
                            ' fixed while the major axis vector moves back by RefPt, and then the
                            ' recorded factor is divided out. Example: Ratio 0.5 with major length
                            ' 10 gives minor 5; if removing RefPt leaves length 8, Ratio becomes 5
                            ' / 8 = 0.625, and a factor of 1.25 brings it to 0.5.
                            Dim E0 As Ellipse = CType(Ent0, Ellipse)
                            Dim minoraxs = E0.Ratio * E0.m_MajorAxisPt.norm2
                            E0.m_MajorAxisPt -= ei.RefPt
                            E0.Ratio = minoraxs / E0.m_MajorAxisPt.norm2
                            E0.Ratio /= ei.DegisenObje
                            E0.regenVertex()

                        Case UndoRedoEvent.ByBlock
                            ' DegisenObje picks which angle moves back by Angle, 1 for the start
                            ' and 2 for the end; any other value changes neither and the arc is
                            ' only regenerated. Example: an end angle of 1.2 with Angle 0.2
                            ' returns to 1.0.
                            Dim a1 As ArcEntity = CType(Ent0, ArcEntity)
                            Select Case ei.DegisenObje

                                Case 1
                                    a1._StartAngle -= ei.Angle
                                Case 2
                                    a1._EndAngle -= ei.Angle
                            End Select
                            a1.regen()

                        Case UndoRedoEvent.BlockozetByInsert

                            ' Exchanges point sets between the entity and the stored polyline. The
                            ' entity's current shape is cloned into olupts first, because its
                            ' Points array is then resized to the stored count and overwritten
                            ' with a2's points.
                            Dim a1 As PolyLineObj = CType(Ent0, PolyLineObj)
                            Dim a2 As PolyLineObj = CType(ei.DegisenObje, PolyLineObj)
                            Dim olupts As PolyLineObj = Nothing
                            a1.Clone(olupts)
                            ReDim a1.Points(a2.Points.Count - 1)
                            For i As Integer = 0 To a1.Points.Count - 1
                                a1.Points(i) = New PolylineVertex
                                a1.Points(i) = a2.Points(i)
                            Next

                            ' a3 is the same stored object as a2 and receives the old points, so
                            ' the entry now holds the shape just replaced; redo runs identical
                            ' code and therefore exchanges them back.
                            Dim a3 As PolyLineObj = CType(ei.DegisenObje, PolyLineObj)
                            ReDim a3.Points(olupts.Points.Count - 1)
                            For i As Integer = 0 To a3.Points.Count - 1
                                a3.Points(i) = New PolylineVertex
                                a3.Points(i) = olupts.Points(i)
                            Next
                            ' a2.Closed is read before any Closed flag is assigned, so both
                            ' polylines end up with the stored polyline's Closed value.
                            If a2.Closed = False Then
                                a1.Closed = False
                                a3.Closed = False
                            Else
                                a1.Closed = True
                                a3.Closed = True

                            End If
                            a1.regenVertex()
                            a1.BBoxupdate()

                        Case UndoRedoEvent.BlockyapByInsert

                            ' The arc's center, start angle, end angle and radius are saved in ar,
                            ' st, en and ra, replaced by the late-bound values of DegisenObje, and
                            ' the saved values are then written into DegisenObje through
                            ' CallByName Let.
                            Dim a1 As ArcEntity = CType(Ent0, ArcEntity)
                            Dim ar As New Vector(a1.Center.X, a1.Center.Y, a1.Center.Z)
                            Dim st As Double = a1._StartAngle
                            Dim en As Double = a1._EndAngle
                            Dim ra As Double = a1._Radius
                            a1.Center = CType(CallByName(ei.DegisenObje, StringTable.GetString931(), CallType.Get), Vector)
                            a1._StartAngle = CallByName(ei.DegisenObje, StringTable.GetString1169(), CallType.Get)
                            a1._EndAngle = CallByName(ei.DegisenObje, StringTable.GetString1170(), CallType.Get)
                            a1._Radius = CallByName(ei.DegisenObje, StringTable.GetString850(), CallType.Get)
                            CallByName(ei.DegisenObje, StringTable.GetString931(), CallType.Let, ar)
                            CallByName(ei.DegisenObje, StringTable.StringAt2717(), CallType.Let, st)
                            CallByName(ei.DegisenObje, StringTable.GetString1170(), CallType.Let, en)
                            CallByName(ei.DegisenObje, StringTable.GetString850(), CallType.Let, ra)
                            a1.regen()

                        Case UndoRedoEvent.Eklendi

                            ' Undoing an addition takes the handle out of its layer list only when
                            ' it is present there, so repeating the step does nothing further.
                            If Ent0._Layer.CollectionEntities.Contains(CLng(ei.ObjeID.ToString)) Then
                                Ent0._Layer.CollectionEntities.Remove(ei.ObjeID)


                                ' Polylines whose TypeAlt is one of the listed values and that
                                ' carry Attributes also have their related texts and block inserts
                                ' taken out of their layers.
                                Select Case Ent0.Type
                                    Case EntityType.PolyLine
                                        Select Case Ent0.TypeAlt
                                            Case 756, 761, 767, 768
                                                Dim pol As PolyLineObj = CType(Ent0, PolyLineObj)
                                                If Not pol.Attributes Is Nothing Then
                                                    Dim ColAttbsText As New ArrayList
                                                    ' The attribute under this StringTable key supplies
                                                    ' the id that related texts and block inserts are
                                                    ' matched against.
                                                    Dim UniqID1 As Long = pol.Attributes(StringTable.GetString868()).DefaultValue
                                                    ' The layer collection is reached through three
                                                    ' late-bound property reads on
                                                    ' GeometryHelpers.ActiveDoc1, and only visible,
                                                    ' unfrozen layers are searched, so matches on hidden
                                                    ' or frozen layers remain.
                                                    For Each lay1 As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString867(), CallType.Get)
                                                        If lay1.IsVisible And lay1.isFrozen = False Then
                                                            For Each ic As IntPtr In lay1.CollectionEntities
                                                                Dim entHandle As GCHandle = GCHandle.FromIntPtr(ic)
                                                                Dim ent As Entity = DirectCast(entHandle.Target, Entity)
                                                                Select Case ent.Type
                                                                    Case EntityType.Text
                                                                        Select Case ent.TypeAlt
                                                                            Case 769
                                                                                Dim etext As TextObj = CType(ent, TextObj)
                                                                                ' A text matches when it shares the polyline's mmID
                                                                                ' or when its Uniqid equals the attribute id.
                                                                                If etext.mmID = pol.mmID Or (etext.Uniqid = UniqID1) Then
                                                                                    ColAttbsText.Add(etext)

                                                                                End If
                                                                            Case Else
                                                                        End Select
                                                                    Case EntityType.BlockInsert
                                                                        Select Case ent.TypeAlt
                                                                            Case 769
                                                                                Dim InsertBlock1 As BlockInsert = CType(ent, BlockInsert)
                                                                                If InsertBlock1.Attributes.ContainsKey(StringTable.GetString868()) Then
                                                                                    ' A block insert matches when it has an attribute
                                                                                    ' under the same key whose value, converted with
                                                                                    ' CInt, equals the id.
                                                                                    If CInt(InsertBlock1.Attributes(StringTable.GetString868()).DefaultValue) = UniqID1 Then
                                                                                        ColAttbsText.Add(InsertBlock1)

                                                                                    End If
                                                                                End If
                                                                            Case Else
                                                                        End Select
                                                                    Case Else
                                                                End Select
                                                            Next
                                                        End If
                                                    Next
                                                    ' Matches are gathered first and removed only after
                                                    ' the scan, so no layer's CollectionEntities is
                                                    ' modified while it is being enumerated.
                                                    For Each ent As Entity In ColAttbsText
                                                        ent._Layer.CollectionEntities.Remove(ent.Handle)
                                                    Next
                                                    ColAttbsText = Nothing
                                                End If
                                            Case Else

                                        End Select

                                    Case Else
                                End Select


                            End If

                        Case UndoRedoEvent.Silindi

                            ' Undoing a deletion puts the handle back into its layer list when it
                            ' is absent; the entity was found through its GCHandle above.
                            If Not Ent0._Layer.CollectionEntities.Contains(CLng(ei.ObjeID.ToString)) Then
                                Ent0._Layer.CollectionEntities.Add(ei.ObjeID)

                            End If


                        Case UndoRedoEvent.GripDegisti
                            ' DegisenObje is the displacement the grip was moved by; each branch
                            ' below subtracts it from the grip that GripNo selects, and redo adds
                            ' it.
                            Select Case ei.ObjeType
                                Case EntityType.Line
                                    Dim Line1 As Line = CType(Ent0, Line)
                                    ' Grip 1 is the line's start point and grip 2 its end point;
                                    ' any other number leaves the line unchanged.
                                    Select Case ei.GripNo
                                        Case 1
                                            Line1.StartPt -= CType(ei.DegisenObje, Vector)
                                        Case 2
                                            Line1.EndPt -= CType(ei.DegisenObje, Vector)
                                    End Select

                                Case EntityType.PolyLine, EntityType.EnhHat
                                    Dim Poly1 As PolyLineObj = CType(Ent0, PolyLineObj)
                                    Dim Pt As PolylineVertex
                                    ' For polylines and hatches GripNo is used directly as the
                                    ' index into Points, so it must be within the array or the
                                    ' access throws and ends the loop. The vertex is read, shifted
                                    ' and stored back.
                                    Pt = Poly1.Points(ei.GripNo)
                                    Pt.Location -= CType(ei.DegisenObje, Vector)
                                    Poly1.Points(ei.GripNo) = Pt
                                    Poly1.regenVertex()
                                    ' Polylines of this TypeAlt also call direk_etiket_guncelle
                                    ' after the vertex moves.
                                    If Poly1.TypeAlt = 756 Then
                                        Poly1.direk_etiket_guncelle()
                                    End If
                                Case EntityType.MultiLine
                                    Dim Poly1 As MultiLine = CType(Ent0, MultiLine)
                                    Dim Pt As PolylineVertex
                                    Pt = Poly1.Points(ei.GripNo)
                                    Pt.Location -= CType(ei.DegisenObje, Vector)
                                    Poly1.Points(ei.GripNo) = Pt
                                    Poly1.regenVertex()
                                Case EntityType.Spline
                                    Dim Poly1 As Spline = CType(Ent0, Spline)
                                    Dim Pt As PolylineVertex
                                    Pt = Poly1.Points(ei.GripNo)
                                    Pt.Location -= CType(ei.DegisenObje, Vector)
                                    Poly1.Points(ei.GripNo) = Pt
                                    Poly1.regenVertex()
                                Case EntityType.Point
                                    ' The displacement's three components are read through
                                    ' late-bound names and passed negated to MoveEnd, so the point
                                    ' moves back by the whole vector.
                                    Ent0.MoveEnd(-CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                                    Ent0.BBoxupdate()
                                    Ent0.regen()
                                Case EntityType.Circle
                                    Dim C0 As Circle = CType(Ent0, Circle)

                                    ' A circle grip moves the whole circle back with the same
                                    ' negated MoveEnd.
                                    Ent0.MoveEnd(-CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                                    Ent0.BBoxupdate()
                                    Ent0.regen()
                                Case EntityType.Arc
                                    Dim Arc1 As ArcEntity = CType(Ent0, ArcEntity)
                                    Dim pt1 As New Vector
                                    Dim pt2 As New Vector
                                    Dim pt3 As New Vector
                                    ' Three points on the arc are built in the XY plane: pt1 at
                                    ' the start angle, pt2 halfway along the arc and pt3 at the
                                    ' end angle.
                                    pt1.X = Arc1.Center.X + Arc1._Radius * Math.Cos(Arc1._StartAngle)
                                    pt1.Y = Arc1.Center.Y + Arc1._Radius * Math.Sin(Arc1._StartAngle)
                                    ' When the start angle is below the end angle the middle angle
                                    ' is their average. Otherwise the arc passes through angle 0,
                                    ' and the other branch gives (start + 2π + end) / 2. Example:
                                    ' start 5.5 and end 0.5 give 5.5 + 0.3916 + 0.25 = 6.1416.
                                    If Arc1._StartAngle < Arc1._EndAngle Then
                                        pt2.X = Arc1.Center.X + Arc1._Radius * Math.Cos((Arc1._StartAngle + Arc1._EndAngle) / 2)
                                        pt2.Y = Arc1.Center.Y + Arc1._Radius * Math.Sin((Arc1._StartAngle + Arc1._EndAngle) / 2)
                                    Else
                                        Dim boy As Double = (2 * Math.PI - Arc1._StartAngle) / 2
                                        boy = Arc1._StartAngle + boy + Arc1._EndAngle / 2
                                        pt2.X = Arc1.Center.X + Arc1._Radius * Math.Cos(boy)
                                        pt2.Y = Arc1.Center.Y + Arc1._Radius * Math.Sin(boy)
                                    End If
                                    pt3.X = Arc1.Center.X + Arc1._Radius * Math.Cos(Arc1._EndAngle)
                                    pt3.Y = Arc1.Center.Y + Arc1._Radius * Math.Sin(Arc1._EndAngle)

                                    ' Grip 0 moves the whole arc back; grip 1 moves the start
                                    ' point and grip 2 the end point, after which a new circle is
                                    ' fitted through the three points.
                                    Select Case ei.GripNo
                                        Case 0
                                            Arc1.MoveEnd(-CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                                        Case 1
                                            pt1 += New Vector(-CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                                        Case 2
                                            pt3 += New Vector(-CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))

                                    End Select
                                    Dim center1 As New Vector(0.0, 0.0, 0.0)
                                    Dim center2 As Vector
                                    Dim N2 As Double
                                    Dim radius1 As Single = N2
                                    ' FindCircle_3Point fills center1 and radius1 and returns
                                    ' whether it succeeded; those outputs become the arc's center
                                    ' and radius below.
                                    Dim boolval As Boolean = GeometryHelpers.FindCircle_3Point(pt1, pt2, pt3, center1, radius1)
                                    N2 = radius1
                                    ' A new circle is applied only when GripNo is 1 or above and
                                    ' FindCircle_3Point finds a circle through the three points.
                                    ' Otherwise the arc keeps its center, radius and angles.
                                    If (ei.GripNo >= 1) And boolval Then
                                        ' The sign of the Z component of (pt3 - pt2) × (pt1 - pt2)
                                        ' gives the turning direction of the three points. When it
                                        ' is negative the two angles are swapped so that sweeping
                                        ' by increasing angle from start to end still passes pt2,
                                        ' matching how pt2 was taken above.
                                        Dim vec1, vec2 As Vector
                                        vec1 = (pt3 - pt2).norm
                                        vec2 = (pt1 - pt2).norm
                                        Dim y1 As Boolean = False
                                        If vec1.crossProduct(vec1, vec2).Z < 0 Then
                                            y1 = True

                                        End If
                                        Dim vec3 As Vector = New Vector(1.0, 0.0, 0.0)
                                        center2 = (pt1 - center1).norm
                                        ' Each angle is measured from the +X axis: Acos of the
                                        ' unit vector's X component gives 0 to π, and a negative Y
                                        ' reflects it to 2π minus that, so angles lie in [0, 2π).
                                        ' Example: the unit vector (0, -1) gives π/2, reflected to
                                        ' 3π/2.
                                        Dim ang1 As Double = Math.Acos(vec3.dot_product(vec3, center2))
                                        If center2.Y < 0 Then
                                            ang1 = 2 * Math.PI - ang1
                                        End If
                                        center2 = (pt3 - center1).norm
                                        Dim ang2 As Double = Math.Acos(vec3.dot_product(vec3, center2))
                                        If center2.Y < 0 Then
                                            ang2 = 2 * Math.PI - ang2
                                        End If
                                        If y1 Then
                                            Dim ang3 As Double = ang1
                                            ang1 = ang2
                                            ang2 = ang3

                                        End If
                                        ' N2 carries the fitted radius; radius, center and both
                                        ' angles are replaced together before the zero MoveEnd.
                                        Arc1._Radius = N2
                                        Arc1.Center = center1
                                        Arc1._StartAngle = ang1
                                        Arc1._EndAngle = ang2
                                        Arc1.MoveEnd(0, 0, 0)
                                    End If

                                    Arc1.BBoxupdate()
                                    Arc1.regen()

                                ' Dimensions are handled late-bound through StringTable member
                                ' names. Grips 1, 2 and 3 move the first, second and third point
                                ' members back by the stored displacement.
                                Case EntityType.DimentionLinear, EntityType.DimentionAligned
                                    Dim LineDim As Object = Ent0
                                    Select Case ei.GripNo
                                        Case 1
                                            CallByName(LineDim, StringTable.GetString1211(), CallType.Let, CallByName(LineDim, StringTable.GetString1211(), CallType.Get) - ei.DegisenObje)
                                        Case 2
                                            CallByName(LineDim, StringTable.GetString1212(), CallType.Let, CallByName(LineDim, StringTable.GetString1212(), CallType.Get) - ei.DegisenObje)
                                        Case 3
                                            CallByName(LineDim, StringTable.GetString1213(), CallType.Let, CallByName(LineDim, StringTable.GetString1213(), CallType.Get) - ei.DegisenObje)
                                    End Select
                                    Dim nrm As Vector
                                    ' nrm is the normalized cross product of a vector read from
                                    ' the second point minus the first with the Z axis, so it lies
                                    ' in the XY plane at right angles to that vector.
                                    nrm = nrm.crossProduct(CType(CallByName(CallByName(LineDim, StringTable.GetString1212(), CallType.Get) - CallByName(LineDim, StringTable.GetString1211(), CallType.Get), StringTable.GetString851(), CallType.Get), Vector), New Vector(0.0, 0.0, 1.0)).norm
                                    Dim vec2 As New Vector
                                    Dim found As Boolean
                                    ' The line through the first two points is intersected with a
                                    ' line through the third point, given by points 100 units
                                    ' either side of it along nrm; vec2 receives the intersection.
                                    Call GeometryHelpers.intersection_line_line_no_bbox(CType(CallByName(LineDim, StringTable.GetString1211(), CallType.Get), Vector), CType(CallByName(LineDim, StringTable.GetString1212(), CallType.Get), Vector), CType(CallByName(LineDim, StringTable.GetString1213(), CallType.Get), Vector) + (nrm * 100), CType(CallByName(LineDim, StringTable.GetString1213(), CallType.Get), Vector) - (nrm * 100), vec2, found)

                                    ' The distance from the third point to vec2 is stored, nrm
                                    ' becomes the unit vector from vec2 to the third point so its
                                    ' sign follows the side the point is on, and the third point
                                    ' is moved to the midpoint of the first two plus that distance
                                    ' along nrm. Example: points (0,0) and (10,0) with the third
                                    ' at (3,4) give vec2 (3,0), distance 4, nrm (0,1) and a new
                                    ' third point (5,4).
                                    CallByName(LineDim, StringTable.GetString1214(), CallType.Let, (CType(CallByName(LineDim, StringTable.GetString1213(), CallType.Get), Vector) - vec2).norm2)
                                    nrm = (CType(CallByName(LineDim, StringTable.GetString1213(), CallType.Get), Vector) - vec2).norm

                                    CallByName(LineDim, StringTable.GetString1213(), CallType.Let, (CallByName(LineDim, StringTable.GetString1212(), CallType.Get) + CallByName(LineDim, StringTable.GetString1211(), CallType.Get)) / 2 + nrm * CallByName(LineDim, StringTable.GetString1214(), CallType.Get))

                                    ' Two late-bound methods named in StringTable run once the
                                    ' points are settled; the same pair ends every dimension
                                    ' branch.
                                    CallByName(LineDim, StringTable.GetString1216(), CallType.Method)
                                    CallByName(LineDim, StringTable.GetString824(), CallType.Method)
                                    ' Exit Select leaves the Select on ObjeType only, so the
                                    ' bounding box update and regen after the outer Select still
                                    ' run.
                                    Exit Select

                                Case EntityType.DimentionRadius, EntityType.DimentionDiameter

                                    Dim monami As Object = Ent0
                                    ' Only grip 3 moves the third point; it is then rebuilt as the
                                    ' first point plus width times vec1, where width and vec1 are
                                    ' late-bound properties of the third minus the first point and
                                    ' the second minus the first.
                                    Select Case ei.GripNo
                                        Case 3
                                            CallByName(monami, StringTable.GetString1213(), CallType.Let, CallByName(monami, StringTable.GetString1213(), CallType.Get) - ei.DegisenObje)

                                    End Select
                                    Dim width As Double = CallByName(CallByName(monami, StringTable.GetString1213(), CallType.Get) - CallByName(monami, StringTable.GetString1211(), CallType.Get), StringTable.CachedString546(), CallType.Get)
                                    Dim vec1 As Vector = CType(CallByName(CallByName(monami, StringTable.GetString1212(), CallType.Get) - CallByName(monami, StringTable.GetString1211(), CallType.Get), StringTable.GetString851(), CallType.Get), Vector)
                                    CallByName(monami, StringTable.GetString1213(), CallType.Let, CType(CallByName(monami, StringTable.GetString1211(), CallType.Get), Vector) + (width * vec1))
                                    CallByName(monami, StringTable.GetString1216(), CallType.Method)
                                    CallByName(monami, StringTable.GetString824(), CallType.Method)


                                Case EntityType.DimentionAngular

                                    Dim monami As Object = Ent0
                                    ' Only grip 3 moves the third point; the value under
                                    ' StringTable.GetString1214 is then recomputed from a
                                    ' late-bound property of the third point minus the first.
                                    Select Case ei.GripNo
                                        Case 3
                                            CallByName(monami, StringTable.GetString1213(), CallType.Let, CallByName(monami, StringTable.GetString1213(), CallType.Get) - ei.DegisenObje)

                                    End Select
                                    CallByName(monami, StringTable.GetString1214(), CallType.Let, CallByName(CallByName(monami, StringTable.GetString1213(), CallType.Get) - CallByName(monami, StringTable.GetString1211(), CallType.Get), StringTable.CachedString546(), CallType.Get))
                                    CallByName(monami, StringTable.GetString1216(), CallType.Method)
                                    CallByName(monami, StringTable.GetString824(), CallType.Method)



                                Case EntityType.Leader
                                    Dim ldr As Leader = CType(Ent0, Leader)
                                    Dim pt As PolylineVertex
                                    ' Leader points are indexed directly by GripNo; after the
                                    ' shift the leader refreshes its dimension data and bounding
                                    ' box.
                                    pt = ldr.points(ei.GripNo)
                                    pt.Location -= CType(ei.DegisenObje, Vector)
                                    ldr.points(ei.GripNo) = pt
                                    ldr.DimDataUpdate()
                                    ldr.BBoxupdate()

                            End Select
                        Case UndoRedoEvent.MirrorMove
                            ' MirrorEnd receives the two values Ekle stored for the mirror,
                            ' DegisenObje first and RefPt second.
                            Ent0.MirrorEnd(ei.DegisenObje, ei.RefPt)
                        Case UndoRedoEvent.RotateMove
                            ' Rotation is undone by turning through the negative of the recorded
                            ' angle about the Z axis through RefPt.
                            Ent0.RotateEnd(ei.RefPt, New Vector(0, 0, 1), -ei.Angle)
                        Case UndoRedoEvent.ScaleMove
                            ' Scaling is undone with the reciprocal factor on all three axes about
                            ' RefPt: a recorded factor of 4 is reversed with 0.25.
                            Ent0.ScaleEnd(ei.RefPt, New Vector(1 / ei.Angle, 1 / ei.Angle, 1 / ei.Angle))
                        Case UndoRedoEvent.TasindiRefPt
                            ' The recorded displacement's three components are negated, so the
                            ' entity moves back by the whole vector.
                            Ent0.MoveEnd(-CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), -CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                            Ent0.BBoxupdate()
                            Ent0.regen()
                        ' These events cast to a fixed entity type; if the entity is of another
                        ' type the cast throws and the rest of the level is skipped through the
                        ' Catch.
                        Case UndoRedoEvent.DegistiGrip
                            CType(Ent0, Line).StartPt -= CType(ei.DegisenObje, Vector)
                        Case UndoRedoEvent.DegistiRefpt
                            CType(Ent0, Line).EndPt -= CType(ei.DegisenObje, Vector)
                        Case UndoRedoEvent.TasindiScalee
                            CType(Ent0, RayLine).EndPt -= CType(ei.DegisenObje, Vector)
                        Case UndoRedoEvent.TasindiRefPt3d
                            CType(Ent0, ConstLine).EndPt -= CType(ei.DegisenObje, Vector)
                        Case UndoRedoEvent.TasindiAngle
                            CType(Ent0, Circle)._radius -= ei.DegisenObje
                        Case Else
                    End Select
                    ' Every handled entry gets a bounding box update and regen here, even when its
                    ' branch already did one.
                    Ent0.BBoxupdate()
                    Ent0.regen()


                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' The drawing list is updated first, then the GL view is repainted and the background
        ' image saved last.
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()

    End Sub

    ''' <summary>
    ''' Reapplies every entry at the current level with the opposite sign or direction from Undo.
    ''' Errors end the loop with a message, and the view is still refreshed.
    ''' </summary>
    Sub redo()
        Try
            RibbonSetup.MainForm.DegisiklikVar = True
            ' Same preparation as Undo: the drawing is marked modified and SecimGrips cleared
            ' before any geometry moves.
            RibbonSetup.MainForm.SecimGrips.Clear()
            ' UndoRedoDuzey is not changed here, so which entries are redone depends entirely on
            ' the level set before the call.
            For Each ei As EventItem In RibbonSetup.MainForm.activePage.UndoRedoCollection.Values
                If ei.No = RibbonSetup.MainForm.activePage.UndoRedoDuzey Then

                    Dim ent1 As GCHandle = GCHandle.FromIntPtr(ei.ObjeID)
                    Dim Ent0 As Entity = DirectCast(ent1.Target, Entity)
                    Select Case ei.EventType
                        Case UndoRedoEvent.LayerDegisti

                            Ent0._Layer.CollectionEntities.Remove(Ent0.Handle)
                            ' Redo moves the entity to DegisenObje, the layer passed as Degisen
                            ' when recording, which is the counterpart of DegisenObje2 used by
                            ' Undo.
                            Ent0._Layer = CType(ei.DegisenObje, Layers)
                            Ent0.regen()
                            Ent0._Layer.CollectionEntities.Add(Ent0.Handle)

                        Case UndoRedoEvent.Offset

                            ' The reverse of Undo: the major axis vector gains RefPt with the
                            ' minor axis length held, then Ratio is multiplied by the factor.
                            ' Example: Ratio 0.5 with major length 8 gives minor 4; length 10
                            ' after adding RefPt gives 0.4, and a factor of 1.25 gives 0.5.
                            Dim E0 As Ellipse = CType(Ent0, Ellipse)
                            Dim minoraxs = E0.Ratio * E0.m_MajorAxisPt.norm2
                            E0.m_MajorAxisPt += ei.RefPt
                            E0.Ratio = minoraxs / E0.m_MajorAxisPt.norm2
                            E0.Ratio *= ei.DegisenObje
                            E0.regenVertex()

                        Case UndoRedoEvent.ByBlock
                            Dim a1 As ArcEntity = CType(Ent0, ArcEntity)
                            ' Adds Angle back to the start angle for 1 or the end angle for 2; an
                            ' end angle of 1.0 with Angle 0.2 returns to 1.2.
                            Select Case ei.DegisenObje

                                Case 1
                                    a1._StartAngle += ei.Angle
                                Case 2
                                    a1._EndAngle += ei.Angle
                            End Select
                            a1.regen()

                        Case UndoRedoEvent.BlockozetByInsert

                            ' Identical to Undo: each call exchanges the entity's points with the
                            ' stored polyline's, so redo brings back the shape Undo put aside.
                            Dim a1 As PolyLineObj = CType(Ent0, PolyLineObj)
                            Dim a2 As PolyLineObj = CType(ei.DegisenObje, PolyLineObj)
                            Dim olupts As PolyLineObj = Nothing
                            a1.Clone(olupts)
                            ReDim a1.Points(a2.Points.Count - 1)
                            For i As Integer = 0 To a1.Points.Count - 1
                                a1.Points(i) = New PolylineVertex
                                a1.Points(i) = a2.Points(i)
                            Next

                            Dim a3 As PolyLineObj = CType(ei.DegisenObje, PolyLineObj)
                            ReDim a3.Points(olupts.Points.Count - 1)
                            For i As Integer = 0 To a3.Points.Count - 1
                                a3.Points(i) = New PolylineVertex
                                a3.Points(i) = olupts.Points(i)
                            Next
                            If a2.Closed = False Then
                                a1.Closed = False
                                a3.Closed = False
                            Else
                                a1.Closed = True
                                a3.Closed = True

                            End If
                            a1.regenVertex()
                            a1.BBoxupdate()

                        Case UndoRedoEvent.BlockyapByInsert

                            ' Same exchange as in Undo, so the arc and the stored object trade
                            ' their values again.
                            Dim a1 As ArcEntity = CType(Ent0, ArcEntity)
                            Dim ar As New Vector(a1.Center.X, a1.Center.Y, a1.Center.Z)
                            Dim st As Double = a1._StartAngle
                            Dim en As Double = a1._EndAngle
                            Dim ra As Double = a1._Radius
                            a1.Center = CType(CallByName(ei.DegisenObje, StringTable.GetString931(), CallType.Get), Vector)
                            a1._StartAngle = CallByName(ei.DegisenObje, StringTable.GetString1169(), CallType.Get)
                            a1._EndAngle = CallByName(ei.DegisenObje, StringTable.GetString1170(), CallType.Get)
                            a1._Radius = CallByName(ei.DegisenObje, StringTable.GetString850(), CallType.Get)
                            CallByName(ei.DegisenObje, StringTable.GetString931(), CallType.Let, ar)
                            CallByName(ei.DegisenObje, StringTable.StringAt2717(), CallType.Let, st)
                            CallByName(ei.DegisenObje, StringTable.GetString1170(), CallType.Let, en)
                            CallByName(ei.DegisenObje, StringTable.GetString850(), CallType.Let, ra)
                            a1.regen()

                        ' Redoing an addition puts the handle back into its layer list only when
                        ' it is absent there.
                        Case UndoRedoEvent.Eklendi
                            If Not Ent0._Layer.CollectionEntities.Contains(CLng(ei.ObjeID.ToString)) Then
                                Ent0._Layer.CollectionEntities.Add(ei.ObjeID)

                            End If
                        Case UndoRedoEvent.Silindi
                            ' Redoing a deletion takes the handle out of its layer list again when
                            ' it is present.
                            If Ent0._Layer.CollectionEntities.Contains(CLng(ei.ObjeID.ToString)) Then
                                Ent0._Layer.CollectionEntities.Remove(ei.ObjeID)
                            End If

                        Case UndoRedoEvent.GripDegisti

                            ' The displacement is added back to the same grip Undo subtracted it
                            ' from, with the same index rules for each entity type.
                            Select Case ei.ObjeType
                                Case EntityType.Line  'line
                                    Dim Line1 As Line = CType(Ent0, Line)
                                    Select Case ei.GripNo
                                        Case 1
                                            Line1.StartPt += CType(ei.DegisenObje, Vector)
                                        Case 2
                                            Line1.EndPt += CType(ei.DegisenObje, Vector)
                                    End Select

                                Case EntityType.PolyLine, EntityType.EnhHat
                                    Dim Poly1 As PolyLineObj = CType(Ent0, PolyLineObj)
                                    Dim Pt As PolylineVertex
                                    Pt = Poly1.Points(ei.GripNo)
                                    Pt.Location += CType(ei.DegisenObje, Vector)
                                    Poly1.Points(ei.GripNo) = Pt
                                    Poly1.regenVertex()
                                    If Poly1.TypeAlt = 756 Then
                                        Poly1.direk_etiket_guncelle()
                                    End If

                                Case EntityType.MultiLine
                                    Dim Poly1 As MultiLine = CType(Ent0, MultiLine)
                                    Dim Pt As PolylineVertex
                                    Pt = Poly1.Points(ei.GripNo)
                                    Pt.Location += CType(ei.DegisenObje, Vector)
                                    Poly1.Points(ei.GripNo) = Pt
                                    Poly1.regenVertex()

                                Case EntityType.Spline
                                    Dim Poly1 As Spline = CType(Ent0, Spline)
                                    Dim Pt As PolylineVertex
                                    Pt = Poly1.Points(ei.GripNo)
                                    Pt.Location += CType(ei.DegisenObje, Vector)
                                    Poly1.Points(ei.GripNo) = Pt
                                    Poly1.regenVertex()
                                    Poly1.regenVertex()
                                Case EntityType.Point
                                    Ent0.MoveEnd(CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                                    Ent0.BBoxupdate()
                                    Ent0.regen()
                                Case EntityType.Circle
                                    Dim C0 As Circle = CType(Ent0, Circle)

                                    Ent0.MoveEnd(CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                                    Ent0.BBoxupdate()
                                    Ent0.regen()
                                Case EntityType.Arc
                                    Dim Arc1 As ArcEntity = CType(Ent0, ArcEntity)
                                    Dim pt1 As New Vector
                                    Dim pt2 As New Vector
                                    Dim pt3 As New Vector
                                    pt1.X = Arc1.Center.X + Arc1._Radius * Math.Cos(Arc1._StartAngle)
                                    pt1.Y = Arc1.Center.Y + Arc1._Radius * Math.Sin(Arc1._StartAngle)
                                    If Arc1._StartAngle < Arc1._EndAngle Then
                                        pt2.X = Arc1.Center.X + Arc1._Radius * Math.Cos((Arc1._StartAngle + Arc1._EndAngle) / 2)
                                        pt2.Y = Arc1.Center.Y + Arc1._Radius * Math.Sin((Arc1._StartAngle + Arc1._EndAngle) / 2)
                                    Else
                                        Dim boy As Double = (2 * Math.PI - Arc1._StartAngle) / 2
                                        boy = Arc1._StartAngle + boy + Arc1._EndAngle / 2
                                        pt2.X = Arc1.Center.X + Arc1._Radius * Math.Cos(boy)
                                        pt2.Y = Arc1.Center.Y + Arc1._Radius * Math.Sin(boy)

                                    End If

                                    pt3.X = Arc1.Center.X + Arc1._Radius * Math.Cos(Arc1._EndAngle)
                                    pt3.Y = Arc1.Center.Y + Arc1._Radius * Math.Sin(Arc1._EndAngle)

                                    ' As in Undo, grip 0 moves the whole arc, while grips 1 and 2
                                    ' move the start or end point, here by the displacement
                                    ' without negation, before the circle is refitted.
                                    Select Case ei.GripNo
                                        Case 0
                                            Arc1.MoveEnd(CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                                        Case 1
                                            pt1 += New Vector(CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                                        Case 2
                                            pt3 += New Vector(CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))

                                    End Select

                                    Dim center1 As New Vector(0.0, 0.0, 0.0)
                                    Dim center2 As Vector
                                    Dim N2 As Double
                                    Dim radius1 As Single = N2
                                    Dim boolval As Boolean = GeometryHelpers.FindCircle_3Point(pt1, pt2, pt3, center1, radius1)
                                    N2 = radius1
                                    ' As in undo, the new circle is applied only for GripNo 1 or
                                    ' above when a circle is found.
                                    If (ei.GripNo >= 1) And boolval Then
                                        Dim vec1, vec2 As Vector
                                        vec1 = (pt3 - pt2).norm
                                        vec2 = (pt1 - pt2).norm
                                        Dim y1 As Boolean = False
                                        If vec1.crossProduct(vec1, vec2).Z < 0 Then
                                            y1 = True
                                        End If
                                        Dim vec3 As Vector = New Vector(1.0, 0.0, 0.0)
                                        center2 = (pt1 - center1).norm
                                        Dim ang1 As Double = Math.Acos(vec3.dot_product(vec3, center2))
                                        If center2.Y < 0 Then
                                            ang1 = 2 * Math.PI - ang1
                                        End If
                                        center2 = (pt3 - center1).norm
                                        Dim ang2 As Double = Math.Acos(vec3.dot_product(vec3, center2))
                                        If center2.Y < 0 Then
                                            ang2 = 2 * Math.PI - ang2
                                        End If
                                        If y1 Then
                                            Dim ang3 As Double = ang1
                                            ang1 = ang2
                                            ang2 = ang3

                                        End If
                                        Arc1._Radius = N2
                                        Arc1.Center = center1
                                        Arc1._StartAngle = ang1
                                        Arc1._EndAngle = ang2
                                        Arc1.MoveEnd(0, 0, 0)
                                    End If

                                    Arc1.BBoxupdate()
                                    Arc1.regen()
                                ' Same rebuild of the third point as in Undo, after the
                                ' displacement is added to grip 1, 2 or 3.
                                Case EntityType.DimentionLinear, EntityType.DimentionAligned
                                    Dim LineDim As Object = Ent0
                                    Select Case ei.GripNo
                                        Case 1
                                            CallByName(LineDim, StringTable.GetString1211(), CallType.Let, CallByName(LineDim, StringTable.GetString1211(), CallType.Get) + ei.DegisenObje)
                                        Case 2
                                            CallByName(LineDim, StringTable.GetString1212(), CallType.Let, CallByName(LineDim, StringTable.GetString1212(), CallType.Get) + ei.DegisenObje)
                                        Case 3
                                            CallByName(LineDim, StringTable.GetString1213(), CallType.Let, CallByName(LineDim, StringTable.GetString1213(), CallType.Get) + ei.DegisenObje)
                                    End Select
                                    Dim nrm As Vector
                                    nrm = nrm.crossProduct(CType(CallByName(CallByName(LineDim, StringTable.GetString1212(), CallType.Get) - CallByName(LineDim, StringTable.GetString1211(), CallType.Get), StringTable.GetString851(), CallType.Get), Vector), New Vector(0.0, 0.0, 1.0)).norm
                                    Dim vec2 As New Vector
                                    Dim found As Boolean
                                    Call GeometryHelpers.intersection_line_line_no_bbox(CType(CallByName(LineDim, StringTable.GetString1211(), CallType.Get), Vector), CType(CallByName(LineDim, StringTable.GetString1212(), CallType.Get), Vector), CType(CallByName(LineDim, StringTable.GetString1213(), CallType.Get), Vector) + (nrm * 100), CType(CallByName(LineDim, StringTable.GetString1213(), CallType.Get), Vector) - (nrm * 100), vec2, found)

                                    CallByName(LineDim, StringTable.GetString1214(), CallType.Let, (CType(CallByName(LineDim, StringTable.GetString1213(), CallType.Get), Vector) - vec2).norm2)
                                    nrm = (CType(CallByName(LineDim, StringTable.GetString1213(), CallType.Get), Vector) - vec2).norm

                                    CallByName(LineDim, StringTable.GetString1213(), CallType.Let, (CallByName(LineDim, StringTable.GetString1212(), CallType.Get) + CallByName(LineDim, StringTable.GetString1211(), CallType.Get)) / 2 + nrm * CallByName(LineDim, StringTable.GetString1214(), CallType.Get))

                                    CallByName(LineDim, StringTable.GetString1216(), CallType.Method)
                                    CallByName(LineDim, StringTable.GetString824(), CallType.Method)
                                    Exit Select
                                Case EntityType.DimentionRadius, EntityType.DimentionDiameter

                                    Dim monami As Object = Ent0
                                    ' Only grip 3 moves forward; the third point is then rebuilt
                                    ' from the first point exactly as in Undo.
                                    Select Case ei.GripNo
                                        Case 3
                                            CallByName(monami, StringTable.GetString1213(), CallType.Let, CallByName(monami, StringTable.GetString1213(), CallType.Get) + ei.DegisenObje)

                                    End Select
                                    Dim width As Double = CallByName(CallByName(monami, StringTable.GetString1213(), CallType.Get) - CallByName(monami, StringTable.GetString1211(), CallType.Get), StringTable.CachedString546(), CallType.Get)
                                    Dim vec1 As Vector = CType(CallByName(CallByName(monami, StringTable.GetString1212(), CallType.Get) - CallByName(monami, StringTable.GetString1211(), CallType.Get), StringTable.GetString851(), CallType.Get), Vector)
                                    CallByName(monami, StringTable.GetString1213(), CallType.Let, CType(CallByName(monami, StringTable.GetString1211(), CallType.Get), Vector) + (width * vec1))
                                    CallByName(monami, StringTable.GetString1216(), CallType.Method)
                                    CallByName(monami, StringTable.GetString824(), CallType.Method)


                                Case EntityType.DimentionAngular

                                    Dim monami As Object = Ent0
                                    ' Only grip 3 moves forward; the stored value under
                                    ' StringTable.GetString1214 is then recomputed as in Undo.
                                    Select Case ei.GripNo
                                        Case 3
                                            CallByName(monami, StringTable.GetString1213(), CallType.Let, CallByName(monami, StringTable.GetString1213(), CallType.Get) + ei.DegisenObje)

                                    End Select
                                    CallByName(monami, StringTable.GetString1214(), CallType.Let, CallByName(CallByName(monami, StringTable.GetString1213(), CallType.Get) - CallByName(monami, StringTable.GetString1211(), CallType.Get), StringTable.CachedString546(), CallType.Get))
                                    CallByName(monami, StringTable.GetString1216(), CallType.Method)
                                    CallByName(monami, StringTable.GetString824(), CallType.Method)

                                Case EntityType.Leader
                                    Dim ldr As Leader = CType(Ent0, Leader)
                                    Dim pt As PolylineVertex
                                    ' The leader vertex selected by GripNo moves forward by the
                                    ' displacement, then the leader's data and box are refreshed.
                                    pt = ldr.points(ei.GripNo)
                                    pt.Location += CType(ei.DegisenObje, Vector)
                                    ldr.points(ei.GripNo) = pt
                                    ldr.DimDataUpdate()
                                    ldr.BBoxupdate()

                            End Select
                        Case UndoRedoEvent.MirrorMove

                            Ent0.MirrorEnd(ei.RefPt, ei.DegisenObje)

                        Case UndoRedoEvent.RotateMove

                            ' Rotation is reapplied with the recorded angle itself about the Z
                            ' axis through RefPt.
                            Ent0.RotateEnd(ei.RefPt, New Vector(0, 0, 1), ei.Angle)

                        Case UndoRedoEvent.ScaleMove

                            ' The recorded factor is applied directly, the inverse of Undo's
                            ' reciprocal: a factor of 4 scales by 4 again.
                            Ent0.ScaleEnd(ei.RefPt, New Vector(ei.Angle, ei.Angle, ei.Angle))

                        Case UndoRedoEvent.TasindiRefPt

                            ' Moves the entity by the stored components without negation.
                            Ent0.MoveEnd(CallByName(ei.DegisenObje, StringTable.MoveName1(), CallType.Get), CallByName(ei.DegisenObje, StringTable.MoveName2(), CallType.Get), CallByName(ei.DegisenObje, StringTable.GetString869(), CallType.Get))
                            Ent0.BBoxupdate()
                            Ent0.regen()

                        ' These events cast to the same fixed entity types as in Undo and add the
                        ' delta instead of subtracting it.
                        Case UndoRedoEvent.DegistiGrip

                            CType(Ent0, Line).StartPt += CType(ei.DegisenObje, Vector)

                        Case UndoRedoEvent.DegistiRefpt

                            CType(Ent0, Line).EndPt += CType(ei.DegisenObje, Vector)

                        Case UndoRedoEvent.TasindiScalee

                            CType(Ent0, RayLine).EndPt += CType(ei.DegisenObje, Vector)

                        Case UndoRedoEvent.TasindiRefPt3d

                            CType(Ent0, ConstLine).EndPt += CType(ei.DegisenObje, Vector)

                        Case UndoRedoEvent.TasindiAngle

                            CType(Ent0, Circle)._radius += ei.DegisenObje
                        Case Else
                    End Select
                    ' As in Undo, every handled entry ends with a bounding box update and regen.
                    Ent0.BBoxupdate()
                    Ent0.regen()

                End If


            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Same refresh order as Undo: drawing list, GL repaint, then the background image.
        RibbonSetup.MainForm.CizimListUpdate(0)

        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()

    End Sub

End Class
End Namespace
