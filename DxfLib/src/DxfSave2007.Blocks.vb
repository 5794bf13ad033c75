' Writes the block-related parts of a DXF output one line at a time: one record per block, then
' the block definitions with their entities, then two fixed records. Each line comes from a
' StringTable method or from a Block's name, handle, origin or entities. The blocks are read from
' _document through a late-bound property read. dxfsaveClasses_BLOCKS_RECORD must run before
' dxfsaveBlocks, because it stores each block's record handle in Handledxf; dxfsaveBlocks writes
' that value back and then replaces it with the block's own begin handle. dxfsaveCreateViewports
' uses no document data and writes the same text on every call.
Imports System.Runtime.InteropServices
Imports CadTools
Imports ObjLib

Partial Public Class DxfSave2007

    ''' <summary>
    ''' Writes a fixed 78-line preamble that holds three fixed 20-line records, then one 20-line
    ''' record per exported block, then two closing lines. Every count here is even, and each
    ''' dynamic value sits on an even line of its record: the handle is the fourth line and the name
    ''' the twelfth. Adding or dropping a single line anywhere shifts every following line out of
    ''' its pairing.
    ''' </summary>
    Public Sub dxfsaveClasses_BLOCKS_RECORD(ByVal file As System.IO.StreamWriter)

        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.aH())
        file.WriteLine(StringTable.bc_2())
        file.WriteLine(StringTable.ai())
        file.WriteLine(StringTable.De())
        file.WriteLine(StringTable.eE())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.ev_3())
        file.WriteLine(StringTable.bi_2())
        file.WriteLine(StringTable.bt())
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.ai())
        file.WriteLine(StringTable.De())
        ' GN here, and GP and GQ in the next two fixed records, are the strings dxfsaveBlocks
        ' writes after eu in its three fixed begin/end pairs. That is the same position where its
        ' loop writes Blk.Handledxf, so a change to one side must be matched on the other.
        file.WriteLine(StringTable.GN())
        file.WriteLine(StringTable.fW())
        file.WriteLine(StringTable.fw_3())
        file.WriteLine(StringTable.fX())
        file.WriteLine(StringTable.Gn_4())
        file.WriteLine(StringTable.fW())
        file.WriteLine(StringTable.fY())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.eE())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.ew_2())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.GO_3())
        file.WriteLine(StringTable.bc_2())
        file.WriteLine(StringTable.am_2())
        file.WriteLine(StringTable.Gb_2())
        file.WriteLine(StringTable.Go_2())
        file.WriteLine(StringTable.bi_2())
        file.WriteLine(StringTable.bs())
        file.WriteLine(StringTable.dl())
        file.WriteLine(StringTable.bt())
        file.WriteLine(StringTable.Ev_2())
        file.WriteLine(StringTable.bs())
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.ai())
        file.WriteLine(StringTable.De())
        file.WriteLine(StringTable.GP())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.eE())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.ew_2())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.GO_3())
        file.WriteLine(StringTable.bc_2())
        file.WriteLine(StringTable.Bj_3())
        file.WriteLine(StringTable.Gb_2())
        file.WriteLine(StringTable.Gp_2())
        file.WriteLine(StringTable.bi_2())
        file.WriteLine(StringTable.bs())
        file.WriteLine(StringTable.dl())
        file.WriteLine(StringTable.bt())
        file.WriteLine(StringTable.Ev_2())
        file.WriteLine(StringTable.bs())
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.ai())
        file.WriteLine(StringTable.De())
        file.WriteLine(StringTable.GQ())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.eE())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.ew_2())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.GO_3())
        file.WriteLine(StringTable.bc_2())
        file.WriteLine(StringTable.Gq_2())
        file.WriteLine(StringTable.Gb_2())
        file.WriteLine(StringTable.GR_2())
        file.WriteLine(StringTable.bi_2())
        file.WriteLine(StringTable.bs())
        file.WriteLine(StringTable.dl())
        file.WriteLine(StringTable.bt())
        file.WriteLine(StringTable.Ev_2())
        file.WriteLine(StringTable.bs())

        ' The collection is fetched by a property name taken from the table and resolved only at
        ' run time, so a wrong name fails when this line runs. Each element must be a Block, or
        ' the For Each conversion throws.
        For Each Blk As Block In CallByName(_document, StringTable.BK(), CallType.Get)

            ' This five-name test must stay identical to the one in dxfsaveBlocks. A block that
            ' passes only here gets a record but no definition. A block that passes only there
            ' would be written with whatever Handledxf held before. VB's And evaluates all five
            ' comparisons, with no short-circuit.
            If (Blk.Name <> StringTable.Gr() And Blk.Name <> StringTable.GS() And Blk.Name <> StringTable.Gs() And Blk.Name <> StringTable.GT() And Blk.Name <> StringTable.Gt()) Then
                'Handle
                Blk.Handledxf = NextHandle()
                ' The handle just stored on the block is written as the record's fourth line. It
                ' stays on Blk.Handledxf so that dxfsaveBlocks can write it again into the block's
                ' begin and closing records.
                file.WriteLine(StringTable.aM())
                file.WriteLine(StringTable.ai())
                file.WriteLine(StringTable.FE())
                file.WriteLine(Blk.Handledxf)
                file.WriteLine(StringTable.eu())
                file.WriteLine(StringTable.eE())
                file.WriteLine(StringTable.eV())
                file.WriteLine(StringTable.ew_2())
                file.WriteLine(StringTable.eV())
                file.WriteLine(StringTable.GO_3())
                file.WriteLine(StringTable.aO())
                file.WriteLine(Blk.Name)
                file.WriteLine(StringTable.Gb_2())
                file.WriteLine(StringTable.aM())
                file.WriteLine(StringTable.Ff())
                file.WriteLine(StringTable.aM())
                file.WriteLine(StringTable.dl())
                file.WriteLine(StringTable.eE())
                file.WriteLine(StringTable.Ev_2())
                file.WriteLine(StringTable.aM())
            End If

        Next

        ' These two lines end the table after the last record. If no block passes the name test,
        ' the output is the 78-line preamble followed directly by these two lines.
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.aN())

    End Sub

    ''' <summary>
    ''' Writes four header lines and three fixed begin/closing pairs. Then, for each block passing
    ''' the same name test as dxfsaveClasses_BLOCKS_RECORD, it writes a begin record, the block's
    ''' entities and a closing record, and ends with two lines. Each exported block uses two
    ''' NextHandle calls here: one for the begin record, which is kept in Handledxf, and one for the
    ''' closing record, which is not kept.
    ''' </summary>
    Public Sub dxfsaveBlocks(ByVal file As System.IO.StreamWriter)

        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.I())
        file.WriteLine(StringTable.bc_2())
        file.WriteLine(StringTable.K())
        file.WriteLine(StringTable.bC())

        ' Each fixed BJ_2 begin record is followed at once by its Bk_2 closing record. Both
        ' records of a pair write the same string after eu (GN, then GP, then GQ), which ties them
        ' to the matching fixed records of dxfsaveClasses_BLOCKS_RECORD.
        file.WriteLine(StringTable.BJ_2())
        file.WriteLine(StringTable.De())
        file.WriteLine(StringTable.GU())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.GN())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.Gu_2())
        file.WriteLine(StringTable.bY())
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.GV_2())
        file.WriteLine(StringTable.bc_2())
        file.WriteLine(StringTable.am_2())
        file.WriteLine(StringTable.bi_2())
        file.WriteLine(StringTable.bs())
        file.WriteLine(StringTable.bL_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.bM())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.bm_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.bj())
        file.WriteLine(StringTable.am_2())
        file.WriteLine(StringTable.bH())
        file.WriteLine(StringTable.A())
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.Bk_2())
        file.WriteLine(StringTable.De())
        file.WriteLine(StringTable.Gv())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.GN())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.Gu_2())
        file.WriteLine(StringTable.bY())
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.GW())
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.BJ_2())
        file.WriteLine(StringTable.De())
        file.WriteLine(StringTable.Gw_3())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.GP())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.Gu_2())
        file.WriteLine(StringTable.GX())
        file.WriteLine(StringTable.bt())
        file.WriteLine(StringTable.bY())
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.GV_2())
        file.WriteLine(StringTable.bc_2())
        file.WriteLine(StringTable.Bj_3())
        file.WriteLine(StringTable.bi_2())
        file.WriteLine(StringTable.bs())
        file.WriteLine(StringTable.bL_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.bM())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.bm_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.bj())
        file.WriteLine(StringTable.Bj_3())
        file.WriteLine(StringTable.bH())
        file.WriteLine(StringTable.A())
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.Bk_2())
        file.WriteLine(StringTable.De())
        file.WriteLine(StringTable.Gx_2())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.GP())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.Gu_2())
        file.WriteLine(StringTable.GX())
        file.WriteLine(StringTable.bt())
        file.WriteLine(StringTable.bY())
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.GW())
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.BJ_2())
        file.WriteLine(StringTable.De())
        file.WriteLine(StringTable.GY_2())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.GQ())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.Gu_2())
        file.WriteLine(StringTable.GX())
        file.WriteLine(StringTable.bt())
        file.WriteLine(StringTable.bY())
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.GV_2())
        file.WriteLine(StringTable.bc_2())
        file.WriteLine(StringTable.Gq_2())
        file.WriteLine(StringTable.bi_2())
        file.WriteLine(StringTable.bs())
        file.WriteLine(StringTable.bL_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.bM())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.bm_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.bj())
        file.WriteLine(StringTable.Gq_2())
        file.WriteLine(StringTable.bH())
        file.WriteLine(StringTable.A())
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.Bk_2())
        file.WriteLine(StringTable.De())
        file.WriteLine(StringTable.Gy_3())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.GQ())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.Gu_2())
        file.WriteLine(StringTable.GX())
        file.WriteLine(StringTable.bt())
        file.WriteLine(StringTable.bY())
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.GW())

        ' This is the same late-bound read as in dxfsaveClasses_BLOCKS_RECORD. The record handle
        ' is carried on each Block object rather than in a list. Pairing therefore only needs both
        ' reads to return the same blocks, not the same order.
        For Each Blk As Block In CallByName(_document, StringTable.BK(), CallType.Get)

            If (Blk.Name <> StringTable.Gr() And Blk.Name <> StringTable.GS() And Blk.Name <> StringTable.Gs() And Blk.Name <> StringTable.GT() And Blk.Name <> StringTable.Gt()) Then

                Dim Handledxf2 As String
                ' This keeps the record handle set by dxfsaveClasses_BLOCKS_RECORD, because
                ' Handledxf is overwritten below and the closing record still needs it.
                Dim HandledxfRecord As String = Blk.Handledxf

                ' Example: with exportable blocks A then B, NextHandle is called for A's record
                ' and then B's record in dxfsaveClasses_BLOCKS_RECORD. It is then called here for
                ' A's begin, A's closing record, B's begin and B's closing record, in that order.
                Handledxf2 = NextHandle()


                file.WriteLine(StringTable.bC())
                file.WriteLine(StringTable.BJ_2())
                file.WriteLine(StringTable.De())
                file.WriteLine(Handledxf2)
                file.WriteLine(StringTable.eu())
                ' The record handle is written before the overwrite on the next line; swapping the
                ' two lines would write the new begin handle here instead. Afterwards Handledxf
                ' holds the begin handle. Calling dxfsaveBlocks a second time without re-running
                ' dxfsaveClasses_BLOCKS_RECORD would therefore write begin handles where record
                ' handles are expected.
                file.WriteLine(Blk.Handledxf)
                Blk.Handledxf = Handledxf2
                file.WriteLine(StringTable.eV())
                file.WriteLine(StringTable.Gu_2())
                file.WriteLine(StringTable.FH())
                file.WriteLine(StringTable.aM())
                file.WriteLine(StringTable.eV())
                file.WriteLine(StringTable.GV_2())
                file.WriteLine(StringTable.aO())
                file.WriteLine(Blk.Name)
                file.WriteLine(StringTable.Ff())
                file.WriteLine(StringTable.aM())
                file.WriteLine(StringTable.bL_2())
                ' Double.ToString formats with the current culture. Replace then swaps every
                ' occurrence of one table string for another in that text, in the same way for X,
                ' Y and Z, so all three coordinates use one format.
                file.WriteLine(Replace(Blk.Origin.X.ToString, StringTable.af_2(), StringTable.aF()))
                file.WriteLine(StringTable.bM())
                file.WriteLine(Replace(Blk.Origin.Y.ToString, StringTable.af_2(), StringTable.aF()))
                file.WriteLine(StringTable.bm_2())
                file.WriteLine(Replace(Blk.Origin.Z.ToString, StringTable.af_2(), StringTable.aF()))
                ' The block name is written a second time here, after ef, and it comes from the
                ' same Blk.Name as the line above.
                file.WriteLine(StringTable.ef())
                file.WriteLine(Blk.Name)
                file.WriteLine(StringTable.eE())
                file.WriteLine(StringTable.A())

                'Entities
                Version = Blk.Handledxf
                ' Version is set to the block's new begin handle, and IsDirty is True only while
                ' the entity loop runs. Any member that reads these class fields during an entity
                ' writer therefore sees the current block. If a writer throws, the reset below is
                ' skipped and IsDirty stays True.
                IsDirty = True
                ' Objects holds GCHandle pointers rather than the entities themselves. Each
                ' pointer is turned back into its handle to reach the target object. The handles
                ' are only read here, never freed, so their lifetime stays with whatever allocated
                ' them.
                For Each EntityPtr As IntPtr In Blk.Objects

                    ' GCHandle.FromIntPtr throws on a zero pointer. A target of another type fails
                    ' the CType, and a Nothing target fails at ETE.Type.
                    Dim EntityHandle As GCHandle = GCHandle.FromIntPtr(EntityPtr)
                    Dim ETE As Entity = CType(EntityHandle.Target, Entity)

                    ' Dispatch is on the numeric Type, and each writer appends one entity's lines
                    ' to the same stream between the begin and closing records. Several codes
                    ' share a writer: 19, 190 to 193, and 18 with a non-zero TypeAlt all go to
                    ' dxfsaveEntities_DIMENSION.
                    Select Case ETE.Type

                        Case 1

                            dxfsaveEntities_LINE(file, ETE)

                        Case 3

                            dxfsaveEntities_LWPOLYLINE(file, ETE)

                        Case 44

                            dxfsaveEntities_ARC(file, ETE)

                        Case 4

                            dxfsaveEntities_CIRCLE(file, ETE)

                        Case 45

                            dxfsaveEntities_ELLIPSE(file, ETE)

                        Case 2

                            dxfsaveEntities_POINT(file, ETE)

                        Case 14

                            dxfsaveEntities_SPLINE(file, ETE)

                        Case 13

                            dxfsaveEntities_MLINE(file, ETE)

                        Case 7

                            dxfsaveEntities_TEXT(file, ETE)

                        Case 8

                            dxfsaveEntities_MTEXT(file, ETE)

                        Case 41

                            dxfsaveEntities_RAY(file, ETE)

                        Case 42

                            dxfsaveEntities_XLINE(file, ETE)

                        Case 9

                            dxfsaveEntities_INSERT(file, ETE)

                        Case 10

                            dxfsaveEntities_HATCH(file, ETE)

                        Case 19

                            dxfsaveEntities_DIMENSION(file, ETE)

                        Case 18

                            ' An entity of Type 18 must be a Leader at run time, or DirectCast
                            ' throws. TypeAlt 0 writes it through the leader writer; any other
                            ' value writes it as a dimension.
                            If DirectCast(ETE, Leader).TypeAlt = 0 Then
                                dxfsaveEntities_LEADER(file, ETE)
                            Else
                                dxfsaveEntities_DIMENSION(file, ETE)
                            End If

                        Case 190, 191, 192, 193

                            dxfsaveEntities_DIMENSION(file, ETE)

                        ' The listed types, and any Type not matched above, write nothing, so
                        ' those entities are left out of the block definition without raising an
                        ' error.
                        Case 5, 6, 11, 12, 15, 16, 17, 43

                        Case Else

                    End Select

                Next

                ' The reset happens once per block, after all its entities. IsDirty is therefore
                ' False before the closing record and before the next block sets Version.
                IsDirty = False


                ' The closing record is written even when Objects is empty or none of its entities
                ' were written. Every exported block therefore yields a begin/closing pair.
                file.WriteLine(StringTable.aM())
                file.WriteLine(StringTable.Bk_2())
                file.WriteLine(StringTable.De())
                ' The closing record gets a fresh handle that is not stored anywhere. The value
                ' written after it is the record handle kept before Handledxf was overwritten.
                file.WriteLine(NextHandle())
                file.WriteLine(StringTable.eu())
                file.WriteLine(HandledxfRecord)
                file.WriteLine(StringTable.eV())
                file.WriteLine(StringTable.Gu_2())
                file.WriteLine(StringTable.FH())
                file.WriteLine(StringTable.aM())
                file.WriteLine(StringTable.eV())
                file.WriteLine(StringTable.GW())
            End If

        Next

        ' These two lines end the section. They follow the last block's closing record, or the
        ' third fixed pair when no block passes the name test.
        file.WriteLine(StringTable.bC())
        file.WriteLine(StringTable.h())

    End Sub

    ''' <summary>
    ''' Writes two fixed 100-line records built only from table strings. Nothing is read from
    ''' _document and NextHandle is not called, so the output is identical on every call. Gz_2 and
    ''' gp_4 take the handle position that FE is followed by in the per-block records. Both records
    ''' write GP after eu, the same string as the second fixed record in
    ''' dxfsaveClasses_BLOCKS_RECORD.
    ''' </summary>
    Public Sub dxfsaveCreateViewports(ByVal file As System.IO.StreamWriter)

        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.GZ())
        file.WriteLine(StringTable.FE())
        file.WriteLine(StringTable.Gz_2())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.GP())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.Gu_2())
        file.WriteLine(StringTable.gA_2())
        file.WriteLine(StringTable.eE())
        file.WriteLine(StringTable.FH())
        file.WriteLine(StringTable.aM())

        ' The record continues here with no break in the output. Its 100 lines are even in number,
        ' so anything written after this method keeps the same line pairing.
        file.WriteLine(StringTable.ga())
        file.WriteLine(StringTable.gB_3())
        file.WriteLine(StringTable.GK_2())
        file.WriteLine(StringTable.b())
        file.WriteLine(StringTable.dK())
        file.WriteLine(StringTable.gb_4())
        file.WriteLine(StringTable.gC())
        file.WriteLine(StringTable.bX())
        file.WriteLine(StringTable.gc_3())
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.gD_2())
        file.WriteLine(StringTable.gd())
        file.WriteLine(StringTable.gE())
        file.WriteLine(StringTable.GU())
        file.WriteLine(StringTable.ge_2())
        file.WriteLine(StringTable.gF_3())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.GF())
        file.WriteLine(StringTable.gf_4())
        file.WriteLine(StringTable.Gf_2())
        file.WriteLine(StringTable.gG_3())
        file.WriteLine(StringTable.gg_4())
        file.WriteLine(StringTable.eE())
        file.WriteLine(StringTable.gH_4())
        file.WriteLine(StringTable.eE())
        file.WriteLine(StringTable.eW())
        file.WriteLine(StringTable.gE())
        file.WriteLine(StringTable.Go_2())
        file.WriteLine(StringTable.ge_2())
        file.WriteLine(StringTable.gh_3())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gI())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gi_2())
        file.WriteLine(StringTable.Fn())
        file.WriteLine(StringTable.gJ_2())
        file.WriteLine(StringTable.Fn())
        file.WriteLine(StringTable.gj())
        file.WriteLine(StringTable.Fn())
        file.WriteLine(StringTable.gK_4())
        file.WriteLine(StringTable.Fn())
        file.WriteLine(StringTable.gk_3())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gL())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gl_2())
        file.WriteLine(StringTable.bX())
        file.WriteLine(StringTable.gM_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.GC_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gm())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.GG())
        file.WriteLine(StringTable.Ea())
        file.WriteLine(StringTable.Gg_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.GH_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.Gh())
        file.WriteLine(StringTable.gG_3())
        file.WriteLine(StringTable.gN_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gn_3())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gO())
        file.WriteLine(StringTable.go_4())
        file.WriteLine(StringTable.eg())
        file.WriteLine(StringTable.gP_3())
        file.WriteLine(StringTable.fB())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fb_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fC())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fc_2())
        file.WriteLine(StringTable.bX())
        file.WriteLine(StringTable.fD())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fd_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fE_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fe_3())
        file.WriteLine(StringTable.bX())
        file.WriteLine(StringTable.fF_2())
        file.WriteLine(StringTable.bl())

        ' The second record repeats the first except at fourteen lines, for example gp_4 in place
        ' of Gz_2, and aO in place of eE twice. A change to a shared line usually has to be made
        ' in both records.
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.GZ())
        file.WriteLine(StringTable.FE())
        file.WriteLine(StringTable.gp_4())
        file.WriteLine(StringTable.eu())
        file.WriteLine(StringTable.GP())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.Gu_2())
        file.WriteLine(StringTable.gA_2())
        file.WriteLine(StringTable.eE())
        file.WriteLine(StringTable.FH())
        file.WriteLine(StringTable.aM())

        file.WriteLine(StringTable.ga())
        file.WriteLine(StringTable.gB_3())
        file.WriteLine(StringTable.GK_2())
        file.WriteLine(StringTable.b())
        file.WriteLine(StringTable.dK())
        file.WriteLine(StringTable.gb_4())
        file.WriteLine(StringTable.gC())
        file.WriteLine(StringTable.bX())
        file.WriteLine(StringTable.gc_3())
        file.WriteLine(StringTable.aM())
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.gD_2())
        file.WriteLine(StringTable.gd())
        file.WriteLine(StringTable.gE())
        file.WriteLine(StringTable.GU())
        file.WriteLine(StringTable.ge_2())
        file.WriteLine(StringTable.gF_3())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.GF())
        file.WriteLine(StringTable.gQ_3())
        file.WriteLine(StringTable.Gf_2())
        file.WriteLine(StringTable.gq_4())
        file.WriteLine(StringTable.gg_4())
        file.WriteLine(StringTable.aO())
        file.WriteLine(StringTable.gH_4())
        file.WriteLine(StringTable.aO())
        file.WriteLine(StringTable.eW())
        file.WriteLine(StringTable.gR_3())
        file.WriteLine(StringTable.Go_2())
        file.WriteLine(StringTable.gr_4())
        file.WriteLine(StringTable.gh_3())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gI())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gi_2())
        file.WriteLine(StringTable.Fn())
        file.WriteLine(StringTable.gJ_2())
        file.WriteLine(StringTable.Fn())
        file.WriteLine(StringTable.gj())
        file.WriteLine(StringTable.Fn())
        file.WriteLine(StringTable.gK_4())
        file.WriteLine(StringTable.Fn())
        file.WriteLine(StringTable.gk_3())
        ' This stretch is where the two records differ most: gS_2, gs_3, gT_2, gt_3 and gU_3
        ' replace lines that read bl or bX in the first record.
        file.WriteLine(StringTable.gS_2())
        file.WriteLine(StringTable.gL())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gl_2())
        file.WriteLine(StringTable.gs_3())
        file.WriteLine(StringTable.gM_2())
        file.WriteLine(StringTable.gT_2())
        file.WriteLine(StringTable.GC_2())
        file.WriteLine(StringTable.gt_3())
        file.WriteLine(StringTable.gm())
        file.WriteLine(StringTable.gU_3())
        file.WriteLine(StringTable.GG())
        file.WriteLine(StringTable.Ea())
        file.WriteLine(StringTable.Gg_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.GH_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.Gh())
        file.WriteLine(StringTable.gu_4())
        file.WriteLine(StringTable.gN_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gn_3())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.gO())
        file.WriteLine(StringTable.go_4())
        file.WriteLine(StringTable.eg())
        file.WriteLine(StringTable.gV_4())
        file.WriteLine(StringTable.fB())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fb_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fC())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fc_2())
        file.WriteLine(StringTable.bX())
        file.WriteLine(StringTable.fD())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fd_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fE_2())
        file.WriteLine(StringTable.bl())
        file.WriteLine(StringTable.fe_3())
        file.WriteLine(StringTable.bX())
        file.WriteLine(StringTable.fF_2())
        file.WriteLine(StringTable.bl())

    End Sub

End Class
