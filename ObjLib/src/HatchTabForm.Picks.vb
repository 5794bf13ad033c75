''' <summary>Members of HatchTabForm (HatchTabForm.vb) that the App uses.</summary>
Partial Public Class HatchTabForm
    ''' <summary>The regions and segments picked so far for the draft hatch (TaslakHatch), kept across picks; keyed Collections as Hatch.Regions and Hatch.Segments.</summary>
    Public Shared HatchRegionsPrev As Collection
    Public Shared HatchSegmentsPrev As Collection
End Class
