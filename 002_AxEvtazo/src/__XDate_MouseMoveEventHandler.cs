namespace AxEvtazo {
    using System;
    using Evtazo;


    /// <summary>
    ///Delegate type for handling events.
    ///</summary>
    
    public delegate void __XDate_MouseMoveEventHandler(object sender,  __XDate_MouseMoveEvent e);
}
