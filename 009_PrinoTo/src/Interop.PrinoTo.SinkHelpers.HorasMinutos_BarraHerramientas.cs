namespace PrinoTo
{
	
	
	/// <summary>
	/// Receives events from the time picker's COM connection point; the interface shown declares no
	/// members, so this sink dispatches nothing and only carries its cookie.
	/// </summary>
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public sealed class __HorasMinutos_SinkHelper : __HorasMinutos
	{
		/// <summary>
		/// event connection cookie
		/// </summary>
		public int m_dwCookie;
		
		/// <summary>
		/// Internal constructor: only code in this assembly creates sinks, and the cookie stays
		/// zero until the connection is made.
		/// </summary>
		internal __HorasMinutos_SinkHelper()
		{
			this.m_dwCookie = 0;
		}
	}
	
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class __BarraHerramientas_SinkHelper : __BarraHerramientas
	{
		/// <summary>
		/// delegate field for event: MouseDown
		/// </summary>
		public __BarraHerramientas_MouseDownEventHandler m_MouseDownDelegate;
		/// <summary>
		/// delegate field for event: MouseMove
		/// </summary>
		public __BarraHerramientas_MouseMoveEventHandler m_MouseMoveDelegate;
		/// <summary>
		/// delegate field for event: MouseUp
		/// </summary>
		public __BarraHerramientas_MouseUpEventHandler m_MouseUpDelegate;
		/// <summary>
		/// delegate field for event: LeeTablaDesdeCero
		/// </summary>
		public __BarraHerramientas_LeeTablaDesdeCeroEventHandler m_LeeTablaDesdeCeroDelegate;
		/// <summary>
		/// delegate field for event: Desplegar
		/// </summary>
		public __BarraHerramientas_DesplegarEventHandler m_DesplegarDelegate;
		/// <summary>
		/// delegate field for event: Limpiar
		/// </summary>
		public __BarraHerramientas_LimpiarEventHandler m_LimpiarDelegate;
		/// <summary>
		/// delegate field for event: Refrescar
		/// </summary>
		public __BarraHerramientas_RefrescarEventHandler m_RefrescarDelegate;
		/// <summary>
		/// delegate field for event: Borrar
		/// </summary>
		public __BarraHerramientas_BorrarEventHandler m_BorrarDelegate;
		/// <summary>
		/// delegate field for event: Grabar
		/// </summary>
		public __BarraHerramientas_GrabarEventHandler m_GrabarDelegate;
		/// <summary>
		/// delegate field for event: Principio
		/// </summary>
		public __BarraHerramientas_PrincipioEventHandler m_PrincipioDelegate;
		/// <summary>
		/// delegate field for event: Anterior
		/// </summary>
		public __BarraHerramientas_AnteriorEventHandler m_AnteriorDelegate;
		/// <summary>
		/// delegate field for event: Siguiente
		/// </summary>
		public __BarraHerramientas_SiguienteEventHandler m_SiguienteDelegate;
		/// <summary>
		/// delegate field for event: Final
		/// </summary>
		public __BarraHerramientas_FinalEventHandler m_FinalDelegate;
		/// <summary>
		/// delegate field for event: Cerrar
		/// </summary>
		public __BarraHerramientas_CerrarEventHandler m_CerrarDelegate;
		/// <summary>
		/// delegate field for event: Ayuda
		/// </summary>
		public __BarraHerramientas_AyudaEventHandler m_AyudaDelegate;
		/// <summary>
		/// event connection cookie
		/// </summary>
		public int m_dwCookie;
		
		/// <summary>
		/// Each event method calls the matching delegate field only when it is set; with no handler
		/// attached the event is silently dropped and the control sees no error.
		/// </summary>
		public void MouseDown(ref short a, ref short b, ref float c, ref float d)
		{
			if ((this.m_MouseDownDelegate != null))
			{
				// Arguments are passed by ref, so a handler that changes button, shift or
				// coordinates writes those values back to the control that raised the event.
				this.m_MouseDownDelegate(ref a, ref b, ref c, ref d);
				return;
			}
		}
		
		public void MouseMove(ref short a, ref short b, ref float c, ref float d)
		{
			if ((this.m_MouseMoveDelegate != null))
			{
				this.m_MouseMoveDelegate(ref a, ref b, ref c, ref d);
				return;
			}
		}
		
		public void MouseUp(ref short a, ref short b, ref float c, ref float d)
		{
			if ((this.m_MouseUpDelegate != null))
			{
				this.m_MouseUpDelegate(ref a, ref b, ref c, ref d);
				return;
			}
		}
		
		/// <summary>
		/// Toolbar commands carry no arguments; any record or state they act on must be read by the
		/// handler from the host form.
		/// </summary>
		public void LeeTablaDesdeCero()
		{
			if ((this.m_LeeTablaDesdeCeroDelegate != null))
			{
				this.m_LeeTablaDesdeCeroDelegate();
				return;
			}
		}
		
		public void Desplegar()
		{
			if ((this.m_DesplegarDelegate != null))
			{
				this.m_DesplegarDelegate();
				return;
			}
		}
		
		public void Limpiar()
		{
			if ((this.m_LimpiarDelegate != null))
			{
				this.m_LimpiarDelegate();
				return;
			}
		}
		
		public void Refrescar()
		{
			if ((this.m_RefrescarDelegate != null))
			{
				this.m_RefrescarDelegate();
				return;
			}
		}
		
		public void Borrar()
		{
			if ((this.m_BorrarDelegate != null))
			{
				this.m_BorrarDelegate();
				return;
			}
		}
		
		public void Grabar()
		{
			if ((this.m_GrabarDelegate != null))
			{
				this.m_GrabarDelegate();
				return;
			}
		}
		
		public void Principio()
		{
			if ((this.m_PrincipioDelegate != null))
			{
				this.m_PrincipioDelegate();
				return;
			}
		}
		
		public void Anterior()
		{
			if ((this.m_AnteriorDelegate != null))
			{
				this.m_AnteriorDelegate();
				return;
			}
		}
		
		public void Siguiente()
		{
			if ((this.m_SiguienteDelegate != null))
			{
				this.m_SiguienteDelegate();
				return;
			}
		}
		
		public void Final()
		{
			if ((this.m_FinalDelegate != null))
			{
				this.m_FinalDelegate();
				return;
			}
		}
		
		public void Cerrar()
		{
			if ((this.m_CerrarDelegate != null))
			{
				this.m_CerrarDelegate();
				return;
			}
		}
		
		public void Ayuda()
		{
			if ((this.m_AyudaDelegate != null))
			{
				this.m_AyudaDelegate();
				return;
			}
		}
		
		/// <summary>
		/// All delegates start null, so no event reaches .NET code until the host assigns a handler
		/// to the matching field.
		/// </summary>
		internal __BarraHerramientas_SinkHelper()
		{
			// A cookie of zero marks this sink as not yet connected; the real value is stored here
			// after the sink is advised to the control.
			this.m_dwCookie = 0;
			this.m_MouseDownDelegate = null;
			this.m_MouseMoveDelegate = null;
			this.m_MouseUpDelegate = null;
			this.m_LeeTablaDesdeCeroDelegate = null;
			this.m_DesplegarDelegate = null;
			this.m_LimpiarDelegate = null;
			this.m_RefrescarDelegate = null;
			this.m_BorrarDelegate = null;
			this.m_GrabarDelegate = null;
			this.m_PrincipioDelegate = null;
			this.m_AnteriorDelegate = null;
			this.m_SiguienteDelegate = null;
			this.m_FinalDelegate = null;
			this.m_CerrarDelegate = null;
			this.m_AyudaDelegate = null;
		}
	}
}
