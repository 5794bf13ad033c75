Namespace My.Resources
    Partial Friend Module Resources
        ''' <summary>
        ''' These are fixed strings held in read-only auto-properties, not entries read from a
        ''' resource file, so the same text comes back in every culture.
        ''' </summary>
        Friend ReadOnly Property registryAlnoRen As String = "AlnoRen"
        Friend ReadOnly Property registrySecimKaresiYonSoldan As String = "SelectionWindow"
        Friend ReadOnly Property registrySoldan As String = "LeftToRight"
        Friend ReadOnly Property registrySagdan As String = "RightToLeft"
        ''' <summary>
        ''' The value is a single space, and callers get exactly that.
        ''' </summary>
        Friend ReadOnly Property uyarikenarAl As String = " "
        Friend ReadOnly Property secGenislikOn As String = "promptSelectFirstEdge"
        Friend ReadOnly Property secGenislikArka As String = "promptSelectSecondEdge"
        Friend ReadOnly Property secTabla As String = "promptSelectTangentObject"
        ''' <summary>
        ''' The separator is a colon followed by a space.
        ''' </summary>
        Friend ReadOnly Property enterGecis As String = ": "
        Friend ReadOnly Property adetteNesneSecildi As String = " object(s) selected"
    End Module

    ''' <summary>
    ''' HideModuleName keeps the module name out of IntelliSense. Because these are VB modules,
    ''' their members can still be reached as My.Resources.X without the module name.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Strings
        Friend ReadOnly Property FREEDCADKERNELPLUGIN As String = "FREECADCOMMON"
        Friend ReadOnly Property RHINO4KERNEL As String = "RHINO4KERNEL"
        Friend ReadOnly Property OBJECTARXKERNELPLUGIN As String = "Interactive Solution"
        Friend ReadOnly Property PluginAdded As String = " plug-in added."
    End Module

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module adresname
        Friend ReadOnly Property m_R As String = ""
    End Module
End Namespace
