/* Stands in for advapi32.dll's SetServiceStatus, which SlingshotSvc calls from OnStart and OnStop.
   There is no Windows service control manager here (mono-service hosts the service), so the
   status is accepted and kept as the last one reported, and the call succeeds. */
typedef struct {
    int dwServiceType;
    int dwCurrentState;
    int dwControlsAccepted;
    int dwWin32ExitCode;
    int dwServiceSpecificExitCode;
    int dwCheckPoint;
    int dwWaitHint;
} SERVICE_STATUS;

static SERVICE_STATUS lastStatus;

int SetServiceStatus(void *hServiceStatus, SERVICE_STATUS *lpServiceStatus)
{
    if (lpServiceStatus == 0) return 0;
    lastStatus = *lpServiceStatus;
    return 1;
}
