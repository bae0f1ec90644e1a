''' <summary>
''' The name under which many files import EasyFC ("Imports Easy.Win.FC"). It adds nothing of its
''' own: importing it reaches EasyFC's shared members and its FieldType enum.
''' </summary>
Public Class FC
    Inherits EasyFC
End Class
