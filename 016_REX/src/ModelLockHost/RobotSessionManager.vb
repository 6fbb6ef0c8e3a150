Imports R_o = RobotOM
Imports REX.DRevit2Robot

Namespace ModelLockHost
    Module RobotSessionManager

        ''' <summary>
        ''' Client security ID of the open session
        ''' </summary>
        ''' <remarks></remarks>
        Private clientId As Long

        ''' <summary>
        ''' Authenticates this instance in the Robot Kernel
        ''' </summary>
        ''' <param name="Robapp">An instance of Robot Application</param>
        ''' <remarks></remarks>
        Public Sub OpenRobotSession(ByRef Robapp As R_o.RobotApplication)
            Dim KSvc As R_o.RobotAppKernel 'Kernel
            KSvc = Robapp.Kernel
            Dim server_id As Long 'Server security id
            ' Without a kernel no session is opened and no error is raised; CloseRobotSession
            ' likewise does nothing then.
            If Not KSvc Is Nothing Then
                Dim Remscl As R_o.RobotAppAuthenticateService 'access REX remote client service
                Remscl = KSvc.AuthenticateService
                Dim sn As String
                Dim server_key As String 'Server key (for hascode)
                'Establish a dialogue with REX kernel
                Remscl.Hello("Tester", clientId, server_id, server_key)
                'Obfuscated class object for hash code computation
                Dim clHASH As New clsRKernelHash
                ' The hash is built from the server id and key returned by Hello, so it must
                ' follow that call. clientId, passed to Hello, is kept at module level for
                ' CloseRobotSession.
                sn = clHASH.Hash(server_id, server_key)
                'Open session
                Call KSvc.AuthenticateService.OpenSession(clientId, sn)
            End If
        End Sub

        ''' <summary>
        ''' Releases this instance in the Robot Kernel
        ''' </summary>
        ''' <param name="Robapp">An instance of Robot Application</param>
        ''' <remarks></remarks>
        Public Sub CloseRobotSession(ByRef Robapp As R_o.RobotApplication)
            Dim KSvc As R_o.RobotAppKernel 'Kernel
            KSvc = Robapp.Kernel
            ' Relies on the clientId stored by OpenRobotSession; open and close must use the same
            ' value.
            If Not KSvc Is Nothing Then
                'Close session
                Call KSvc.AuthenticateService.CloseSession(clientId)
            End If
        End Sub
    End Module
End Namespace
