Imports App.Resources

Namespace My.Resources
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
Partial Friend Module Resources

    ''' <summary>
    ''' This field is Nothing until Manager is first read.
    ''' </summary>
    Private resourceMan As Global.System.Resources.ResourceManager

    ''' <summary>
    ''' Nothing here makes every lookup follow the calling thread's CurrentUICulture. A value set
    ''' through Culture is shared by the whole module, so it applies to lookups from every thread.
    ''' </summary>
    Private resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property Manager() As Global.System.Resources.ResourceManager
        Get
            ' The manager is built only on first use. Every getter in this module then shares that
            ' one instance and the resource sets it has already loaded.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name given here must equal the name of the resources file embedded in
                ' this assembly, without its .resources suffix. If it does not, every getter below
                ' throws MissingManifestResourceException instead of returning Nothing. Passing
                ' this module's own assembly means the pictures are read from the binary that
                ' holds this code, plus any satellite assemblies it has for other cultures.
                resourceMan = New Global.System.Resources.ResourceManager("AlnoRen.Resources", GetType(Resources).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            ' This is Nothing until a caller assigns a culture, so it does not report the culture
            ' that lookups actually use.
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            ' The value is stored as given, with no check. Assigning Nothing returns lookups to
            ' the thread's UI culture. A culture without a matching satellite falls back through
            ' its parent cultures to the neutral resources.
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap1() As System.Drawing.Bitmap
        ' Each getter reads the key one position below its own number. GetBitmap1 uses GetString0,
        ' GetIcon33 uses GetString32 and GetBytes102 uses GetString101. Renumbering either the
        ' getters or the string table without the other moves every picture onto its neighbour's
        ' key.
        Dim obj As Object = Manager.GetObject(StringTable.GetString0(), resourceCulture)
        ' GetObject returns Nothing when no culture along the fallback chain holds this key, and
        ' CType passes Nothing through, so callers must allow for a missing picture. An object of
        ' any other type stored under the key throws InvalidCastException here instead.
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap2() As System.Drawing.Bitmap
        ' Getter 2 reads key 1; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString1(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap3() As System.Drawing.Bitmap
        ' Getter 3 reads key 2; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString2(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap4() As System.Drawing.Bitmap
        ' Getter 4 reads key 3; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString3(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap5() As System.Drawing.Bitmap
        ' Getter 5 reads key 4; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString4(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap6() As System.Drawing.Bitmap
        ' Getter 6 reads key 5; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString5(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap7() As System.Drawing.Bitmap
        ' Getter 7 reads key 6; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString6(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap8() As System.Drawing.Bitmap
        ' Getter 8 reads key 7; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString7(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap9() As System.Drawing.Bitmap
        ' Getter 9 reads key 8; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString8(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap10() As System.Drawing.Bitmap
        ' Getter 10 reads key 9; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString9(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap11() As System.Drawing.Bitmap
        ' Getter 11 reads key 10; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString10(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap12() As System.Drawing.Bitmap
        ' Getter 12 reads key 11; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString11(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap13() As System.Drawing.Bitmap
        ' Getter 13 reads key 12; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString12(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap14() As System.Drawing.Bitmap
        ' Getter 14 reads key 13; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString13(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap15() As System.Drawing.Bitmap
        ' Getter 15 reads key 14; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString14(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap16() As System.Drawing.Bitmap
        ' Getter 16 reads key 15; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString15(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap17() As System.Drawing.Bitmap
        ' Getter 17 reads key 16; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString16(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap18() As System.Drawing.Bitmap
        ' Getter 18 reads key 17; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString17(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Byte[].
    '''</summary>
    Friend Function GetBytes19() As Byte()
        ' Getter 19 reads key 18, the first byte-array key.
        Dim obj As Object = Manager.GetObject(StringTable.GetString18(), resourceCulture)
        ' A byte array comes back as the raw stored content. The cast needs an exact Byte() match,
        ' so a resource saved as a stream or a string would throw here.
        Return CType(obj, Byte())
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap20() As System.Drawing.Bitmap
        ' Getter 20 reads key 19; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString19(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap21() As System.Drawing.Bitmap
        ' Getter 21 reads key 20; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString20(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap22() As System.Drawing.Bitmap
        ' Getter 22 reads key 21; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString21(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap23() As System.Drawing.Bitmap
        ' Getter 23 reads key 22; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString22(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap24() As System.Drawing.Bitmap
        ' Getter 24 reads key 23; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString23(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap25() As System.Drawing.Bitmap
        ' Getter 25 reads key 24; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString24(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap26() As System.Drawing.Bitmap
        ' Getter 26 reads key 25; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString25(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap27() As System.Drawing.Bitmap
        ' Getter 27 reads key 26; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString26(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap28() As System.Drawing.Bitmap
        ' Getter 28 reads key 27; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString27(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap29() As System.Drawing.Bitmap
        ' Getter 29 reads key 28; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString28(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap30() As System.Drawing.Bitmap
        ' Getter 30 reads key 29; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString29(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap31() As System.Drawing.Bitmap
        ' Getter 31 reads key 30; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString30(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap32() As System.Drawing.Bitmap
        ' Getter 32 reads key 31; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString31(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Function GetIcon33() As System.Drawing.Icon
        ' Getter 33 reads key 32, the only icon key.
        Dim obj As Object = Manager.GetObject(StringTable.GetString32(), resourceCulture)
        ' This key must hold an icon. Bitmap and Icon are unrelated types, so a bitmap stored
        ' under the same key would fail this cast.
        Return CType(obj, System.Drawing.Icon)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap34() As System.Drawing.Bitmap
        ' Getter 34 reads key 33; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString33(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap35() As System.Drawing.Bitmap
        ' Getter 35 reads key 34; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString34(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap36() As System.Drawing.Bitmap
        ' Getter 36 reads key 35; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString35(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap37() As System.Drawing.Bitmap
        ' Getter 37 reads key 36; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString36(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap38() As System.Drawing.Bitmap
        ' Getter 38 reads key 37; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString37(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap39() As System.Drawing.Bitmap
        ' Getter 39 reads key 38; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString38(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap40() As System.Drawing.Bitmap
        ' Getter 40 reads key 39; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString39(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap41() As System.Drawing.Bitmap
        ' Getter 41 reads key 40; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString40(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap42() As System.Drawing.Bitmap
        ' Getter 42 reads key 41; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString41(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap43() As System.Drawing.Bitmap
        ' Getter 43 reads key 42; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString42(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap44() As System.Drawing.Bitmap
        ' Getter 44 reads key 43; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString43(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap45() As System.Drawing.Bitmap
        ' Getter 45 reads key 44; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString44(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap46() As System.Drawing.Bitmap
        ' Getter 46 reads key 45; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString45(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap47() As System.Drawing.Bitmap
        ' Getter 47 reads key 46; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString46(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap48() As System.Drawing.Bitmap
        ' Getter 48 reads key 47; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString47(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap49() As System.Drawing.Bitmap
        ' Getter 49 reads key 48; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString48(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap50() As System.Drawing.Bitmap
        ' Getter 50 reads key 49; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString49(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap51() As System.Drawing.Bitmap
        ' Getter 51 reads key 50; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString50(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap52() As System.Drawing.Bitmap
        ' Getter 52 reads key 51; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString51(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap53() As System.Drawing.Bitmap
        ' Getter 53 reads key 52; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString52(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap54() As System.Drawing.Bitmap
        ' Getter 54 reads key 53; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString53(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap55() As System.Drawing.Bitmap
        ' Getter 55 reads key 54; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString54(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap56() As System.Drawing.Bitmap
        ' Getter 56 reads key 55; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString55(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap57() As System.Drawing.Bitmap
        ' Getter 57 reads key 56; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString56(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap58() As System.Drawing.Bitmap
        ' Getter 58 reads key 57; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString57(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap59() As System.Drawing.Bitmap
        ' Getter 59 reads key 58; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString58(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap60() As System.Drawing.Bitmap
        ' Getter 60 reads key 59; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString59(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap61() As System.Drawing.Bitmap
        ' Getter 61 reads key 60; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString60(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap62() As System.Drawing.Bitmap
        ' Getter 62 reads key 61; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString61(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap63() As System.Drawing.Bitmap
        ' Getter 63 reads key 62; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString62(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap64() As System.Drawing.Bitmap
        ' Getter 64 reads key 63; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString63(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap65() As System.Drawing.Bitmap
        ' Getter 65 reads key 64; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString64(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap66() As System.Drawing.Bitmap
        ' Getter 66 reads key 65; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString65(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap67() As System.Drawing.Bitmap
        ' Getter 67 reads key 66; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString66(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap68() As System.Drawing.Bitmap
        ' Getter 68 reads key 67; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString67(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap69() As System.Drawing.Bitmap
        ' Getter 69 reads key 68; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString68(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap70() As System.Drawing.Bitmap
        ' Getter 70 reads key 69; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString69(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap71() As System.Drawing.Bitmap
        ' Getter 71 reads key 70; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString70(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap72() As System.Drawing.Bitmap
        ' Getter 72 reads key 71; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString71(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap73() As System.Drawing.Bitmap
        ' Getter 73 reads key 72; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString72(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap74() As System.Drawing.Bitmap
        ' Getter 74 reads key 73; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString73(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap75() As System.Drawing.Bitmap
        ' Getter 75 reads key 74; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString74(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap76() As System.Drawing.Bitmap
        ' Getter 76 reads key 75; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString75(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap77() As System.Drawing.Bitmap
        ' Getter 77 reads key 76; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString76(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap78() As System.Drawing.Bitmap
        ' Getter 78 reads key 77; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString77(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap79() As System.Drawing.Bitmap
        ' Getter 79 reads key 78; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString78(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap80() As System.Drawing.Bitmap
        ' Getter 80 reads key 79; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString79(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap81() As System.Drawing.Bitmap
        ' Getter 81 reads key 80; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString80(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap82() As System.Drawing.Bitmap
        ' Getter 82 reads key 81; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString81(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap83() As System.Drawing.Bitmap
        ' Getter 83 reads key 82; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString82(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap84() As System.Drawing.Bitmap
        ' Getter 84 reads key 83; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString83(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap85() As System.Drawing.Bitmap
        ' Getter 85 reads key 84; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString84(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap86() As System.Drawing.Bitmap
        ' Getter 86 reads key 85; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString85(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap87() As System.Drawing.Bitmap
        ' Getter 87 reads key 86; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString86(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap88() As System.Drawing.Bitmap
        ' Getter 88 reads key 87; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString87(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap89() As System.Drawing.Bitmap
        ' Getter 89 reads key 88; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString88(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap90() As System.Drawing.Bitmap
        ' Getter 90 reads key 89; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString89(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap91() As System.Drawing.Bitmap
        ' Getter 91 reads key 90; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString90(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap92() As System.Drawing.Bitmap
        ' Getter 92 reads key 91; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString91(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap93() As System.Drawing.Bitmap
        ' Getter 93 reads key 92; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString92(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap94() As System.Drawing.Bitmap
        ' Getter 94 reads key 93; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString93(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap95() As System.Drawing.Bitmap
        ' Getter 95 reads key 94; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString94(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap96() As System.Drawing.Bitmap
        ' Getter 96 reads key 95; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString95(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap97() As System.Drawing.Bitmap
        ' Getter 97 reads key 96; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString96(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap98() As System.Drawing.Bitmap
        ' Getter 98 reads key 97; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString97(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap99() As System.Drawing.Bitmap
        ' Getter 99 reads key 98; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString98(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap100() As System.Drawing.Bitmap
        ' Getter 100 reads key 99; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString99(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap101() As System.Drawing.Bitmap
        ' Getter 101 reads key 100; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString100(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Byte[].
    '''</summary>
    Friend Function GetBytes102() As Byte()
        ' Getter 102 reads key 101, a byte-array key.
        Dim obj As Object = Manager.GetObject(StringTable.GetString101(), resourceCulture)
        ' Same rule as GetBytes19: only a stored Byte() passes this cast, and a missing key yields
        ' Nothing.
        Return CType(obj, Byte())
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Byte[].
    '''</summary>
    Friend Function GetBytes103() As Byte()
        ' Getter 103 reads key 102, a byte-array key.
        Dim obj As Object = Manager.GetObject(StringTable.GetString102(), resourceCulture)
        ' Same rule as GetBytes19: only a stored Byte() passes this cast, and a missing key yields
        ' Nothing.
        Return CType(obj, Byte())
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap104() As System.Drawing.Bitmap
        ' Getter 104 reads key 103; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString103(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap105() As System.Drawing.Bitmap
        ' Getter 105 reads key 104; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString104(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap106() As System.Drawing.Bitmap
        ' Getter 106 reads key 105; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString105(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap107() As System.Drawing.Bitmap
        ' Getter 107 reads key 106; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString106(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap108() As System.Drawing.Bitmap
        ' Getter 108 reads key 107; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString107(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap109() As System.Drawing.Bitmap
        ' Getter 109 reads key 108; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString108(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap110() As System.Drawing.Bitmap
        ' Getter 110 reads key 109; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString109(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Byte[].
    '''</summary>
    Friend Function GetBytes111() As Byte()
        ' Getter 111 reads key 110, a byte-array key.
        Dim obj As Object = Manager.GetObject(StringTable.GetString110(), resourceCulture)
        ' Same rule as GetBytes19: only a stored Byte() passes this cast, and a missing key yields
        ' Nothing.
        Return CType(obj, Byte())
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap112() As System.Drawing.Bitmap
        ' Getter 112 reads key 111; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString111(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap113() As System.Drawing.Bitmap
        ' Getter 113 reads key 112; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString112(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap114() As System.Drawing.Bitmap
        ' Getter 114 reads key 113; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString113(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap115() As System.Drawing.Bitmap
        ' Getter 115 reads key 114; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString114(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap116() As System.Drawing.Bitmap
        ' Getter 116 reads key 115; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString115(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap117() As System.Drawing.Bitmap
        ' Getter 117 reads key 116; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString116(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap118() As System.Drawing.Bitmap
        ' Getter 118 reads key 117; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString117(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap119() As System.Drawing.Bitmap
        ' Getter 119 reads key 118; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString118(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap120() As System.Drawing.Bitmap
        ' Getter 120 reads key 119; keep the offset.
        Dim obj As Object = Manager.GetObject(StringTable.GetString119(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmap121() As System.Drawing.Bitmap
        ' Getter 121 reads key 120, the last key used here.
        Dim obj As Object = Manager.GetObject(StringTable.GetString120(), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
End Module
End Namespace
