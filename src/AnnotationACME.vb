''' <summary>
''' The annotation type of an Acme set, which AnnotationType names. The program writes no drawing note
''' for an Acme screw and nut (InsertAnnotations leaves it out), so it selects nothing.
''' </summary>
<Serializable>
Public Class AnnotationACME
End Class
