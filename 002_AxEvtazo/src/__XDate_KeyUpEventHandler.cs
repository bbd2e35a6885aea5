namespace AxEvtazo {
    using System;
    using Evtazo;


    /// <summary>
    ///Delegate type for handling events.
    ///</summary>
    
    public delegate void __XDate_KeyUpEventHandler(object sender,  __XDate_KeyUpEvent e);
}
