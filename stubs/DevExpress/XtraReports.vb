' Stand-in for DevExpress XtraReports, which no registry here serves: only the members that
' the purchase order print uses. It keeps what it is given, bindings too, and renders nothing.
Namespace DevExpress.XtraPrinting
    Public Enum TextAlignment
        MiddleLeft
        MiddleRight
    End Enum
End Namespace

Namespace DevExpress.XtraReports.UI
    ''' <summary>
    ''' This class is empty here, with no bands, DataSource or CreateDocument, unlike the DevExpress
    ''' XtraReport, which has all three.
    ''' </summary>
    Public Class XtraReport
    End Class

    Public Class DetailReportBand
        Public Property DataSource As Object
        Public Property DataMember As String
    End Class

    Public Class XRBinding
        Public Property PropertyName As String
        Public Property DataSource As Object
        Public Property DataMember As String
    End Class

    Public Class XRBindingCollection
        Inherits List(Of XRBinding)

        Public Overloads Sub Add(propertyName As String, dataSource As Object, dataMember As String)
            Add(New XRBinding With {.PropertyName = propertyName, .DataSource = dataSource, .DataMember = dataMember})
        End Sub
    End Class

    Public Class XRControl
        Public Property Text As String
        Public Property Visible As Boolean = True
        Public Property TextAlignment As DevExpress.XtraPrinting.TextAlignment
        Public Property Size As Size
        Public ReadOnly Property DataBindings As New XRBindingCollection
    End Class

    Public Class XRLabel
        Inherits XRControl
    End Class

    Public Class XRTableCell
        Inherits XRControl
    End Class

    Public Class XRPictureBox
        Inherits XRControl
        Public Property Image As Image
    End Class

    Public Class XRTableRow
        Public ReadOnly Property Cells As New List(Of XRTableCell)
    End Class
End Namespace
