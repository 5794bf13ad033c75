Namespace App
''' <summary>
''' Cursors from the icon handles that Bitmap.GetHicon gives. Mono takes Cursor(IntPtr) as an X cursor id, so the icon goes
''' through its file form instead, which both runtimes read: 32 by 32 (Mono draws no cursor under 8 pixels), cursor type,
''' hot spot in the middle as Windows gives an icon used as a cursor.
''' </summary>
Module IconCursor
    Function FromHicon(ByVal hicon As IntPtr) As Cursor
        Dim ms As New IO.MemoryStream
        Icon.FromHandle(New Bitmap(Icon.FromHandle(hicon).ToBitmap(), 32, 32).GetHicon()).Save(ms)
        Dim b As Byte() = ms.ToArray()
        b(2) = 2
        b(10) = 16
        b(12) = 16
        Return New Cursor(New IO.MemoryStream(b))
    End Function
End Module
End Namespace
