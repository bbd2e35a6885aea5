namespace AxEvtazo {
    using System;
    using Evtazo;


    /// <summary>
    ///Delegate type for handling events.
    ///</summary>
    
    public delegate void __XGrid_UpdateEventHandler(object sender,  __XGrid_UpdateEvent e);
}
