' Stand-in for the FastReport report renderer: the settings classes, plain holders of the members
' that frmPrintPreview's designer code sets.

Public Class EnvironmentSettings
    Public Property DesignerSettings As Design.DesignerSettings
    Public Property EmailSettings As Export.Email.EmailSettings
    Public Property PreviewSettings As PreviewSettings
    Public Property ReportSettings As ReportSettings
    Public Property UIStyle As Utils.UIStyle
End Class

Public Class PreviewSettings
    Public Property Icon As Icon
    Public Property Text As String
End Class

Public Class ReportSettings
End Class

Namespace Design
    Public Class DesignerSettings
        Public Property ApplicationConnection As Object
        Public Property DefaultFont As Font
        Public Property Icon As Icon
        Public Property Restrictions As DesignerRestrictions
        Public Property Text As String
    End Class

    Public Class DesignerRestrictions
    End Class
End Namespace

Namespace Export.Email
    Public Class EmailSettings
        Public Property Address As String
        Public Property Host As String
        Public Property MessageTemplate As String
        Public Property Name As String
        Public Property Password As String
        Public Property UserName As String
    End Class
End Namespace

Namespace Utils
    ''' <summary>
    ''' Only Office2007Black is declared in this stub; FastReport's UIStyle offers several other
    ''' styles.
    ''' </summary>
    Public Enum UIStyle
        Office2007Black
    End Enum
End Namespace
