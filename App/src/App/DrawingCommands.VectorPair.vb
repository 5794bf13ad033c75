' Bundles two Vector arrays into one value type.
Imports ObjLib
Imports System.Math


Namespace App
Partial Module DrawingCommands

    Public Structure VectorPair
        ''' <summary>
        ''' Both arrays stay Nothing until assigned.
        ''' </summary>
        Public FirstVectors() As Vector
        Public SecondVectors() As Vector
    End Structure

End Module
End Namespace
