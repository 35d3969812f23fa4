Option Strict On
Public Class ItemData
    '''<summary>
    '''with some OverRide
    '''used to load VB Objects with an Associated Object beneath.
    '''Simulates an SQL recrd like DropDown.
    '''</summary>
    Public Value As Object
    ''' <summary>
    ''' ToString returns this, so list and combo boxes show it while Value carries the data.
    ''' </summary>
    Public Description As String

    Public Sub New(ByVal NewValue As Object, ByVal NewDescription As String)
        MyBase.New()
        Value = NewValue
        Description = NewDescription
    End Sub

    Public Overrides Function ToString() As String
        'we want to display the description for this item on the display
        Return Description
    End Function
End Class
