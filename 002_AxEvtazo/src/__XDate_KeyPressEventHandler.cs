namespace AxEvtazo {
    using System;
    using Evtazo;


    /// <summary>
    ///Delegate type for handling events.
    ///</summary>
    
    public delegate void __XDate_KeyPressEventHandler(object sender,  __XDate_KeyPressEvent e);
}
