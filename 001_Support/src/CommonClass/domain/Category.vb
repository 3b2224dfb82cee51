Imports CommonClass.pickmike.domain

Namespace CommonClass.domain
''' <summary>
''' A category of questions or postings; ObjCategory holds its fields.
''' </summary>
<Serializable()>
Public Class Category
    Inherits ObjCategory
End Class
End Namespace
