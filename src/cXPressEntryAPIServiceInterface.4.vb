Imports XPressEntry

Partial Public Class cXPressEntryAPIServiceInterface
    Implements IXPressEntryAPI, IXPressEntryAPICallbacks, IXPressEntryEventsCallbacks, IRalvariaRFIDCallbacks, IDisposable


End Class
