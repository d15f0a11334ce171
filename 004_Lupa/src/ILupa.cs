using System.Runtime.InteropServices;

namespace Lupa
{
    /// <summary>
    /// This interface is IDispatch-only, so COM hosts reach NivelZoom and Suavizar by name through
    /// late binding.
    /// </summary>
    [ComVisibleAttribute(true)]
    [GuidAttribute("42618266-D95A-49a4-B82D-679C5DCB80EB"),
     InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ILupa
    {
        // Los elementos de la interfaz se enumeran en el orden en el que deben 
        // visualizarse en el examinador de objetos
    
        int NivelZoom
        {
            get;
            set;
        }

        bool Suavizar
        {
            get;
            set;
        }
    }
}
