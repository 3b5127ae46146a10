Imports System.ServiceProcess

''' <summary>
''' Process entry point for the service executable.
''' </summary>
Module ObdeTro

    ''' <summary>
    ''' ServiceBase.Run blocks until every service in the array has stopped.
    ''' </summary>
    Sub Main()
        ' More than one NT Service may run within the same process. To add
        ' another service to this process, change the following line to
        ' create a second service object. For example,
        '
        '   ServicesToRun = New System.ServiceProcess.ServiceBase () {New Service1, New MySecondUserService}
        '
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' NOTE: All NT Services installed by an executable must be listed in
        ' this array.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New Main()}

        ' To run more than one service you have to add them here
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

End Module
