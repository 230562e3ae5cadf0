' Exposes the running assembly's metadata through an Info property that builds a fresh
' AssemblyInfo from the executing assembly on every read.
Imports System.Windows

''' <summary>
''' Logica di interazione per Application.xaml
''' </summary>
Partial Public Class Application
    Inherits System.Windows.Application

    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()>
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
