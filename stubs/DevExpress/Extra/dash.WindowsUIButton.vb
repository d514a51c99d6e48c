' Stand-in for DevExpress.XtraBars.Docking2010.WindowsUIButton (addition): Properties, the button's settings (caption,
' image...), which here are the button's own.
Namespace DevExpress.XtraBars.Docking2010
    Partial Public Class WindowsUIButton
        Public ReadOnly Property Properties As WindowsUIButton
            Get
                Return Me
            End Get
        End Property
    End Class
End Namespace
