Partial Class MDIServicios
    Inherits System.Windows.Forms.Form

End Class
