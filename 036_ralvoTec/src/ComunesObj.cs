/*
 * Declares a nested data holder of string, boolean, integer and double properties with no logic or
 * validation.
 */
using System;

namespace ralvoTec
{
    public class ComunesObj
    {
        public class TipoDocumentosFactura
        {
            public string TipoDte { get; set; }
            public string TipoDocto { get; set; }
            /// <summary>
            /// As a non-nullable Boolean, this reads false until set.
            /// </summary>
            public Boolean TipoDoctoServicio { get; set; }
            public string TipoDoctoPosterior { get; set; }
            public string TipoCtaCte { get; set; }
            public string TipoDoctoGeneracion { get; set; }
            public string AnalisisCtaCte { get; set; }
            public string TipoPago { get; set; }
            public string TipoCompra { get; set; }
            public int Clasificacion { get; set; }
            public string CompraVenta { get; set; }
            public string Indice { get; set; }
            /// <summary>
            /// Defaults to 0.0 and Clasificacion to 0, while the unset string properties stay null.
            /// </summary>
            public Double Diferencia { get; set; }
        }
    }
}
