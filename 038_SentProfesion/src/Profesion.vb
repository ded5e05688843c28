''' <summary>
''' The professions of the employees (table PROFESION). TipoAnalisis and AnalisisClinico hold an
''' instance and call none of its members, so it has none.
''' </summary>
Public Class Profesion

End Class
