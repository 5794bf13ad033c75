' Writes four kinds of entity record (a Leader and several dimension variants) to a StreamWriter
' as a fixed sequence of lines. Nearly every line is a constant from CadTools.StringTable, and
' entity coordinates, text and dimension style names sit at set positions among them. The methods
' that read entity data follow one pattern. They cast the incoming Entity to its concrete type,
' fetch an offset vector zz0 from the active document unless IsDirty is True, and write each
' point's X and Y plus that offset through the same formatting and StringTable replacement. Each
' value's meaning comes from where it sits in the sequence, so the order and count of WriteLine
' calls must be kept exactly.
Imports ObjLib
Imports System.IO

Partial Public Class DxfSave2007

#Region "LEADER"

    ''' <summary>
    ''' Ent1 must be a Leader with at least three points and a TextObj that is not Nothing. The
    ''' output is points(2) first, then the text and its origin, then points(0), points(1) and
    ''' points(0) again. The order in the point list is therefore not the order in the file.
    ''' </summary>
    Public Sub dxfsaveEntities_LEADER(ByVal file As StreamWriter, ByVal Ent1 As Entity)
        ' The shared entity lines must come before anything specific to the leader, because the
        ' lines below continue the same sequence; eS_2 is passed straight through to the common
        ' writer.
        dxfSaveEntities_common(file, Ent1, CadTools.StringTable.eS_2)
        ' This is an implicit narrowing conversion. A non-Leader entity throws here, after the
        ' common lines are already in the stream but before any leader-specific line.
        Dim Ent As Leader = Ent1

#Region "EXTRA and Default Things"
        ' zz0 is the translation added to every coordinate written below. When IsDirty is True it
        ' stays the freshly constructed Vector, and the document is not consulted.
        Dim zz0 As New Vector

        If IsDirty = False Then
            ' This is a late-bound property read on the active document, with the property name
            ' taken from StringTable.gW_2. The result goes through CType, so a missing property or
            ' a value that can't convert to Vector raises an exception and stops the save partway
            ' through this entity.
            zz0 = CType(CallByName(DocumentContext.ActiveDoc1, CadTools.StringTable.gW_2, CallType.Get), Vector)
        End If
#End Region

        ' The leader-specific lines start here, right after the offset is known.
        file.WriteLine(CadTools.StringTable.eV)
        file.WriteLine(CadTools.StringTable.es_3)
        file.WriteLine(CadTools.StringTable.hE)
        file.WriteLine(CadTools.StringTable.he_3)
        file.WriteLine(CadTools.StringTable.GF)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.gd)
        ' Each coordinate is shifted by zz0 and formatted with parameterless ToString, which
        ' follows the current culture for numeric values. Every occurrence of StringTable.af_2 in
        ' that text is then replaced by StringTable.aF. Example: points(2).Location.X = 10.5 with
        ' zz0.X = 100 gives 110.5 before the replacement.
        file.WriteLine(Replace((Ent.points(2).Location.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.GU)
        file.WriteLine(Replace((Ent.points(2).Location.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gF_3)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.Gf_2)
        file.WriteLine(CadTools.StringTable.hF_2)
        file.WriteLine(CadTools.StringTable.Gi_3)
        file.WriteLine(CadTools.StringTable.hF_2)
        file.WriteLine(CadTools.StringTable.hf_3)
        file.WriteLine(CadTools.StringTable.EC)
        file.WriteLine(CadTools.StringTable.hG)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.hg_2)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.hH_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hh_3)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.dm)
        file.WriteLine(CadTools.StringTable.eE)
        ' The text value follows this line. vbCrLf is replaced before vbCr and vbLf so that a
        ' two-character break becomes a single \P. For example, "a" & vbCrLf & "b" gives a\Pb,
        ' while replacing vbCr first would give a\P\Pb.
        file.WriteLine(CadTools.StringTable.hI_3)
        ' Line breaks inside textStr are written as \P, so the text stays on one line and every
        ' following pair keeps its place. A Nothing string writes an empty line.
        file.WriteLine(Replace(Replace(Replace(Ent.TextObj.textStr, vbCrLf, "\P"), vbCr, "\P"), vbLf, "\P"))
        file.WriteLine(CadTools.StringTable.HB)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.Gv)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.Hb_2)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.Gb_2)
        file.WriteLine(CadTools.StringTable.HB)
        file.WriteLine(CadTools.StringTable.eW)
        ' The text origin gets the same zz0 as the leader points, so text and leader move together
        ' and keep their relative placement.
        file.WriteLine(Replace((Ent.TextObj.Origin.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.Go_2)
        file.WriteLine(Replace((Ent.TextObj.Origin.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.HH)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.gh_3)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.gI)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.HI_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.GG)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.Gg_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.GH_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.Gh)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.hi)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.eg)
        file.WriteLine(CadTools.StringTable.hJ_2)
        file.WriteLine(CadTools.StringTable.hj)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.hK_2)
        file.WriteLine(CadTools.StringTable.FE)
        file.WriteLine(CadTools.StringTable.eh)
        file.WriteLine(CadTools.StringTable.hJ_2)
        file.WriteLine(CadTools.StringTable.fK)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.hk)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hL)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.fJ)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hl_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hM_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.fk_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.hm)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.hN_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hn_3)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hO)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.fB)
        ' points(0) is written here and again further down. Both copies take the same offset and
        ' are formatted the same way, so the two values always match.
        file.WriteLine(Replace((Ent.points(0).Location.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.fb_2)
        file.WriteLine(Replace((Ent.points(0).Location.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.fC)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.fc_2)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.fD)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.fd_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.fE_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.fe_3)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.fF_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.ho_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hP)
        file.WriteLine(CadTools.StringTable.hp_2)
        file.WriteLine(CadTools.StringTable.dm)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.hL)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.gd)
        ' points(1) is written only here, between the two copies of points(0).
        file.WriteLine(Replace((Ent.points(1).Location.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.GU)
        file.WriteLine(Replace((Ent.points(1).Location.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gF_3)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.HB)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.Gv)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.Hb_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.eg)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.GF)
        file.WriteLine(CadTools.StringTable.hQ)
        file.WriteLine(CadTools.StringTable.hI_3)
        file.WriteLine(CadTools.StringTable.hq_2)
        file.WriteLine(CadTools.StringTable.gd)
        ' This is the second copy of points(0), identical to the earlier one; moving or dropping
        ' either shifts every line that follows.
        file.WriteLine(Replace((Ent.points(0).Location.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.GU)
        file.WriteLine(Replace((Ent.points(0).Location.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gF_3)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.eh)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hR)
        file.WriteLine(CadTools.StringTable.fY)
        file.WriteLine(CadTools.StringTable.hr_2)
        file.WriteLine(CadTools.StringTable.fY)
        file.WriteLine(CadTools.StringTable.hS)
        file.WriteLine(CadTools.StringTable.fY)
        file.WriteLine(CadTools.StringTable.Gb_2)
        file.WriteLine(CadTools.StringTable.hs_2)
        file.WriteLine(CadTools.StringTable.eg)
        file.WriteLine(CadTools.StringTable.hT_3)
        file.WriteLine(CadTools.StringTable.hi)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.eh)
        file.WriteLine(CadTools.StringTable.ht_2)
        file.WriteLine(CadTools.StringTable.hU)
        file.WriteLine(CadTools.StringTable.gi_2)
        file.WriteLine(CadTools.StringTable.hj)
        file.WriteLine(CadTools.StringTable.hu_2)
        ' From here to the end of the method only table constants are written, so nothing below
        ' depends on the entity.
        file.WriteLine(CadTools.StringTable.dm)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.hL)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.Gf_2)
        file.WriteLine(CadTools.StringTable.hQ)
        file.WriteLine(CadTools.StringTable.GG)
        file.WriteLine(CadTools.StringTable.hF_2)
        file.WriteLine(CadTools.StringTable.hK_2)
        file.WriteLine(CadTools.StringTable.aO)
        file.WriteLine(CadTools.StringTable.hV)
        file.WriteLine(CadTools.StringTable.HB)
        file.WriteLine(CadTools.StringTable.hl_2)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.hv_2)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.hG)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.hg_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hk)
        file.WriteLine(CadTools.StringTable.ht_2)
        file.WriteLine(CadTools.StringTable.fJ)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hW_2)
        file.WriteLine(CadTools.StringTable.ht_2)
        file.WriteLine(CadTools.StringTable.gd)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.GU)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.gF_3)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.Gg_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.hH_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hM_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hN_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hw_3)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.hX_2)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.Gh)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.fN_3)
        file.WriteLine(CadTools.StringTable.Fg_2)
        file.WriteLine(CadTools.StringTable.fn_2)
        ' The method neither flushes nor closes file; that stays with whoever passed the
        ' StreamWriter in.
        file.WriteLine(CadTools.StringTable.aO)
    End Sub

#End Region

#Region "DIMENSION_ANGULAR_3P"

    ''' <summary>
    ''' The output takes nothing from Ent1, so every call writes the same lines in the same order.
    ''' Unlike the leader writer, it neither casts the entity, reads the zz0 offset nor calls
    ''' dxfSaveEntities_common.
    ''' </summary>
    Public Sub dxfsaveEntities_DIMENSION_ANGULAR_3P(ByVal file As StreamWriter, ByVal Ent1 As Entity)

        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.BC_3)
        file.WriteLine(CadTools.StringTable.FE)
        file.WriteLine(CadTools.StringTable.hx_3)
        file.WriteLine(CadTools.StringTable.eu)
        file.WriteLine(CadTools.StringTable.GN)
        file.WriteLine(CadTools.StringTable.eV)
        file.WriteLine(CadTools.StringTable.Gu_2)
        file.WriteLine(CadTools.StringTable.gA_2)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.FH)
        file.WriteLine(CadTools.StringTable.Hd_2)
        file.WriteLine(CadTools.StringTable.ga)
        file.WriteLine(CadTools.StringTable.gB_3)
        file.WriteLine(CadTools.StringTable.GK_2)
        file.WriteLine(CadTools.StringTable.b)
        file.WriteLine(CadTools.StringTable.dK)
        file.WriteLine(CadTools.StringTable.gb_4)
        file.WriteLine(CadTools.StringTable.gC)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.gc_3)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.eV)
        file.WriteLine(CadTools.StringTable.hc)
        file.WriteLine(CadTools.StringTable.aO)
        file.WriteLine(CadTools.StringTable.hY)
        file.WriteLine(CadTools.StringTable.gd)
        file.WriteLine(CadTools.StringTable.hy_2)
        file.WriteLine(CadTools.StringTable.GU)
        file.WriteLine(CadTools.StringTable.hZ)
        file.WriteLine(CadTools.StringTable.gF_3)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.HB)
        file.WriteLine(CadTools.StringTable.hz_2)
        file.WriteLine(CadTools.StringTable.Gv)
        file.WriteLine(CadTools.StringTable.IA_2)
        file.WriteLine(CadTools.StringTable.Hb_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.Ff)
        file.WriteLine(CadTools.StringTable.gm)
        file.WriteLine(CadTools.StringTable.GB)
        file.WriteLine(CadTools.StringTable.FE)
        file.WriteLine(CadTools.StringTable.gO)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.Gf_2)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.gy_4)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.gZ_3)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.gz_4)
        file.WriteLine(CadTools.StringTable.bX)
        file.WriteLine(CadTools.StringTable.ef)
        file.WriteLine(CadTools.StringTable.Cv)
        file.WriteLine(CadTools.StringTable.eV)
        file.WriteLine(CadTools.StringTable.Bq)
        file.WriteLine(CadTools.StringTable.gh_3)
        file.WriteLine(CadTools.StringTable.Ia_3)
        file.WriteLine(CadTools.StringTable.gI)
        file.WriteLine(CadTools.StringTable.IB_2)
        file.WriteLine(CadTools.StringTable.HI_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.gi_2)
        file.WriteLine(CadTools.StringTable.IB_2)
        file.WriteLine(CadTools.StringTable.gJ_2)
        file.WriteLine(CadTools.StringTable.IC_2)
        file.WriteLine(CadTools.StringTable.hd)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.gj)
        file.WriteLine(CadTools.StringTable.He_2)
        file.WriteLine(CadTools.StringTable.gK_4)
        file.WriteLine(CadTools.StringTable.Ic_3)
        file.WriteLine(CadTools.StringTable.ID_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.GF)
        file.WriteLine(CadTools.StringTable.bl)

    End Sub

#End Region

#Region "DIMENSION_ANGULAR_2LINE"

    ''' <summary>
    ''' Writes a DimentionAngular from its two lines' start and end points and a text point, each
    ''' shifted by zz0, plus the user text and the dimension style name. This method does not call
    ''' dxfSaveEntities_common. midTextPoint is written twice, once after the first line's start
    ''' point and once at the very end.
    ''' </summary>
    Public Sub dxfsaveEntities_DIMENSION_ANGULAR_2LINE(ByVal file As StreamWriter, ByVal Ent1 As Entity)
        ' Ent1 must be a DimentionAngular. Otherwise the implicit conversion throws before any
        ' line is written for this entity.
        Dim Ent As DimentionAngular = Ent1

#Region "EXTRA and Default Things"
        ' This is the same offset lookup as in the leader writer, skipped entirely when IsDirty is
        ' True.
        Dim zz0 As New Vector

        If IsDirty = False Then
            zz0 = CType(CallByName(DocumentContext.ActiveDoc1, CadTools.StringTable.gW_2, CallType.Get), Vector)
        End If
#End Region

        file.WriteLine(CadTools.StringTable.eV)
        file.WriteLine(CadTools.StringTable.hc)
        file.WriteLine(CadTools.StringTable.gd)
        ' Points go out in this order: first-line start, text point, second-line start,
        ' second-line end, first-line end, text point again. Swapping two of these calls silently
        ' swaps which geometry lands at which position.
        file.WriteLine(Replace((Ent.FirstLineStrtPt.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.GU)
        file.WriteLine(Replace((Ent.FirstLineStrtPt.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gF_3)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.HB)
        ' Only X and Y come from the point; the line after each pair is a table constant, not a
        ' value read from the entity.
        file.WriteLine(Replace((Ent.midTextPoint.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.Gv)
        file.WriteLine(Replace((Ent.midTextPoint.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.Hb_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.Ff)
        file.WriteLine(CadTools.StringTable.hd)
        file.WriteLine(CadTools.StringTable.eE)
        ' userText is written as is, unlike the leader text, whose line breaks become \P. A value
        ' containing a line break would add lines and shift every later value, and a Nothing value
        ' writes an empty line.
        file.WriteLine(Ent.userText)
        file.WriteLine(CadTools.StringTable.GB)
        file.WriteLine(CadTools.StringTable.FE)
        file.WriteLine(CadTools.StringTable.GG)
        file.WriteLine(CadTools.StringTable.Id_4)
        file.WriteLine(CadTools.StringTable.Ht)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.Hw)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.HX)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.ef)
        ' MyDimStyle must not be Nothing. Its name goes out unchanged, so it too must fit on one
        ' line to keep the following positions intact.
        file.WriteLine(Ent.MyDimStyle.name)
        file.WriteLine(CadTools.StringTable.eV)
        file.WriteLine(CadTools.StringTable.BR_3)
        file.WriteLine(CadTools.StringTable.gh_3)
        ' The second line's points come before the first line's end point, so the file does not
        ' group each line's two points together.
        file.WriteLine(Replace((Ent.SecondLineStrtPt.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gI)
        file.WriteLine(Replace((Ent.SecondLineStrtPt.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.HI_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.gi_2)
        file.WriteLine(Replace((Ent.SecondLineEndPt.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gJ_2)
        file.WriteLine(Replace((Ent.SecondLineEndPt.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.hd)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.gj)
        file.WriteLine(Replace((Ent.FirstLineEndPt.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gK_4)
        file.WriteLine(Replace((Ent.FirstLineEndPt.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.ID_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.gk_3)
        ' This second copy of midTextPoint uses the same offset as the first, so both positions
        ' always agree.
        file.WriteLine(Replace((Ent.midTextPoint.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gL)
        file.WriteLine(Replace((Ent.midTextPoint.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gl_2)
        file.WriteLine(CadTools.StringTable.bl)

    End Sub

#End Region

#Region "DIMENSION_RADIAL"

    ''' <summary>
    ''' Writes a DimentionRadius. Two reference points and a text point are shifted by zz0, followed
    ''' by the user text and the dimension style name, and then a constant tail of table entries.
    ''' Like the two-line angular writer, it does not call dxfSaveEntities_common first.
    ''' </summary>
    Public Sub dxfsaveEntities_DIMENSION_RADIAL(ByVal file As StreamWriter, ByVal Ent1 As Entity)
        ' Ent1 must be a DimentionRadius; any other entity makes this conversion throw before
        ' anything is written.
        Dim Ent As DimentionRadius = Ent1

#Region "EXTRA and Default Things"
        ' The offset is fetched the same way as in the other writers, so all entities saved in one
        ' pass with IsDirty False get the same translation.
        Dim zz0 As New Vector

        If IsDirty = False Then
            zz0 = CType(CallByName(DocumentContext.ActiveDoc1, CadTools.StringTable.gW_2, CallType.Get), Vector)
        End If
#End Region

        file.WriteLine(CadTools.StringTable.eV)
        file.WriteLine(CadTools.StringTable.hc)
        file.WriteLine(CadTools.StringTable.gd)
        ' Both reference points receive the same zz0, so their separation is preserved. For
        ' example, firstreferencepoint (0, 0) and secondreferencepoint (5, 0) with zz0 (100, 50)
        ' become (100, 50) and (105, 50), still 5 apart.
        file.WriteLine(Replace((Ent.firstreferencepoint.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.GU)
        file.WriteLine(Replace((Ent.firstreferencepoint.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gF_3)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.HB)
        ' The text point is shifted too, so its position relative to the reference points doesn't
        ' change.
        file.WriteLine(Replace((Ent.midTextPoint.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.Gv)
        file.WriteLine(Replace((Ent.midTextPoint.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.Hb_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.Ff)
        file.WriteLine(CadTools.StringTable.IE_3)
        file.WriteLine(CadTools.StringTable.eE)
        ' As in the angular writer, userText is not passed through the line-break replacement, so
        ' it must be a single line or the following positions shift.
        file.WriteLine(Ent.userText)
        file.WriteLine(CadTools.StringTable.GB)
        file.WriteLine(CadTools.StringTable.FE)
        file.WriteLine(CadTools.StringTable.GG)
        file.WriteLine(CadTools.StringTable.Ie_4)
        file.WriteLine(CadTools.StringTable.Ht)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.Hw)
        file.WriteLine(CadTools.StringTable.aM)


        file.WriteLine(CadTools.StringTable.HX)
        file.WriteLine(CadTools.StringTable.aM)
        file.WriteLine(CadTools.StringTable.ef)
        ' MyDimStyle must be set; a Nothing style throws here, leaving the entity partly written.
        file.WriteLine(Ent.MyDimStyle.name)

        file.WriteLine(CadTools.StringTable.eV)
        file.WriteLine(CadTools.StringTable.Bp)
        file.WriteLine(CadTools.StringTable.gj)
        ' secondreferencepoint is written only here, well after the user text and style name,
        ' rather than next to firstreferencepoint.
        file.WriteLine(Replace((Ent.secondreferencepoint.X + zz0.X).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.gK_4)
        file.WriteLine(Replace((Ent.secondreferencepoint.Y + zz0.Y).ToString(), CadTools.StringTable.af_2, CadTools.StringTable.aF))
        file.WriteLine(CadTools.StringTable.ID_2)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.GF)
        file.WriteLine(CadTools.StringTable.bl)
        ' From here to the end only table constants are written, identical for every radial
        ' dimension.
        file.WriteLine(CadTools.StringTable.fN_3)
        file.WriteLine(CadTools.StringTable.ex)
        file.WriteLine(CadTools.StringTable.go_4)
        file.WriteLine(CadTools.StringTable.IF_4)
        file.WriteLine(CadTools.StringTable.[If])
        file.WriteLine(CadTools.StringTable.Bs_3)
        file.WriteLine(CadTools.StringTable.fn_2)
        file.WriteLine(CadTools.StringTable.IG_2)
        file.WriteLine(CadTools.StringTable.fn_2)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.[If])
        file.WriteLine(CadTools.StringTable.fY)
        file.WriteLine(CadTools.StringTable.fN_3)
        file.WriteLine(CadTools.StringTable.FF_3)
        file.WriteLine(CadTools.StringTable.fn_2)
        file.WriteLine(CadTools.StringTable.Ig_3)
        file.WriteLine(CadTools.StringTable.fn_2)
        file.WriteLine(CadTools.StringTable.eE)
        file.WriteLine(CadTools.StringTable.fn_2)
        file.WriteLine(CadTools.StringTable.IH_4)
        file.WriteLine(CadTools.StringTable.Ih)
        file.WriteLine(CadTools.StringTable.bl)
        file.WriteLine(CadTools.StringTable.fn_2)
        file.WriteLine(CadTools.StringTable.fZ_2)
        file.WriteLine(CadTools.StringTable.Ih)
        file.WriteLine(CadTools.StringTable.bl)

    End Sub

#End Region

End Class
