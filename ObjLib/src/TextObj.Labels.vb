Imports Tao.OpenGl

''' <summary>Members of TextObj (TextObj.vb) that the App uses: label links and the filled draft text.</summary>
Partial Public Class TextObj
    ''' <summary>The planning id of the entity this label belongs to.</summary>
    Public Uniqid As Long
    ''' <summary>The label kind (the App's EtiketType).</summary>
    Public EtiketTipi As Integer
    ''' <summary>While set, dolgulu_Drawalt fills the glyphs.</summary>
    Public dolgulutext As Boolean

    ''' <summary>Draws the text once in colour renk (0 to 1 per channel), moved by kayma; the glyphs are filled while dolgulutext is set.</summary>
    Public Sub dolgulu_Drawalt(ByVal renk As Vector, ByVal kayma As Vector)
        Dim f As Boolean = _Filled
        _Filled = _Filled Or dolgulutext
        Gl.glPushMatrix()
        Gl.glTranslated(kayma.X, kayma.Y, kayma.Z)
        Gl.glColor3f(CSng(renk.X), CSng(renk.Y), CSng(renk.Z))
        drawalt()
        Gl.glPopMatrix()
        _Filled = f
    End Sub
End Class
