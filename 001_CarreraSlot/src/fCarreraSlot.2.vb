Partial Public Class fCarreraSlot
    Inherits System.Windows.Forms.Form

#Region "Crear el menú de Notas"
#End Region

#Region "Crear y gestionar el menu select de Kedadas."

#End Region


#Region "Crear las tablas de Pilotos con Coche de cada kedada"

#End Region

End Class
