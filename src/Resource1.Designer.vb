Namespace My.Resources
    Friend Class Resource1
        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("LogReceiverOPH.Resource1", GetType(Resource1).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The licence page's file name, beside the executable.
        ''' </summary>
        Friend Shared ReadOnly Property FileLicenseHtml() As String
            Get
                Return ResourceManager.GetString("FileLicenseHtml")
            End Get
        End Property
    End Class
End Namespace
