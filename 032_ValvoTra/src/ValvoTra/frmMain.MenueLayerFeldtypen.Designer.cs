using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
public partial class frmMain : Form
{
 internal virtual LanneTecToolStripMenuItem Layer6ToolStripMenuItem
{
    get
    {
        return _Layer6ToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = Layer6ToolStripMenuItem_MouseMove;
        if (_Layer6ToolStripMenuItem != null)
        {
            _Layer6ToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
        }

        _Layer6ToolStripMenuItem = value;
        if (_Layer6ToolStripMenuItem != null)
        {
            _Layer6ToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
        }
    }
}


internal virtual LanneTecToolStripMenuItem Layer7ToolStripMenuItem
{
    get
    {
        return _Layer7ToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = Layer7ToolStripMenuItem_MouseMove;
        if (_Layer7ToolStripMenuItem != null)
        {
            _Layer7ToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
        }

        _Layer7ToolStripMenuItem = value;
        if (_Layer7ToolStripMenuItem != null)
        {
            _Layer7ToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
        }
    }
}

internal virtual LanneTecToolStripMenuItem Layer8ToolStripMenuItem
{
    get
    {
        return _Layer8ToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = Layer8ToolStripMenuItem_MouseMove;
        if (_Layer8ToolStripMenuItem != null)
        {
            _Layer8ToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
        }

        _Layer8ToolStripMenuItem = value;
        if (_Layer8ToolStripMenuItem != null)
        {
            _Layer8ToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
        }
    }
}

internal virtual LanneTecToolStripMenuItem Layer9ToolStripMenuItem
{
    get
    {
        return _Layer9ToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = Layer9ToolStripMenuItem_MouseMove;
        if (_Layer9ToolStripMenuItem != null)
        {
            _Layer9ToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
        }

        _Layer9ToolStripMenuItem = value;
        if (_Layer9ToolStripMenuItem != null)
        {
            _Layer9ToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
        }
    }
}

internal virtual LanneTecToolStripMenuItem Layer10ToolStripMenuItem
{
    get
    {
        return _Layer10ToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = Layer10ToolStripMenuItem_MouseMove;
        if (_Layer10ToolStripMenuItem != null)
        {
            _Layer10ToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
        }

        _Layer10ToolStripMenuItem = value;
        if (_Layer10ToolStripMenuItem != null)
        {
            _Layer10ToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
        }
    }
}

internal virtual LanneTecToolStripMenuItem LayerAllToolStripMenuItem
{
    get
    {
        return _LayerAllToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = LayerAllToolStripMenuItem_MouseMove;
        if (_LayerAllToolStripMenuItem != null)
        {
            _LayerAllToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
        }

        _LayerAllToolStripMenuItem = value;
        if (_LayerAllToolStripMenuItem != null)
        {
            _LayerAllToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem SymbolManager_Aufruf_ToolStripMenuItem
{
    get
    {
        return _SymbolManager_Aufruf_ToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        EventHandler eventClickEventHandler = SymbolManager_Aufruf_ToolStripMenuItem_Click;
        if (_SymbolManager_Aufruf_ToolStripMenuItem != null)
        {
            _SymbolManager_Aufruf_ToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _SymbolManager_Aufruf_ToolStripMenuItem = value;
        if (_SymbolManager_Aufruf_ToolStripMenuItem != null)
        {
            _SymbolManager_Aufruf_ToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripSeparator ToolStripSeparator17
{
    get
    {
        return _ToolStripSeparator17;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator17 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator18
{
    get
    {
        return _ToolStripSeparator18;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator18 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator20
{
    get
    {
        return _ToolStripSeparator20;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator20 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator22
{
    get
    {
        return _ToolStripSeparator22;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator22 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator21
{
    get
    {
        return _ToolStripSeparator21;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator21 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator23
{
    get
    {
        return _ToolStripSeparator23;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator23 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator24
{
    get
    {
        return _ToolStripSeparator24;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator24 = value;
    }
}

internal virtual ToolStripMenuItem FieldBurnInFullToolStripMenuItem
{
    get
    {
        return _FieldBurnInFullToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldBurnInFullToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = FieldBurnInFullToolStripMenuItem_Click;
        if (_FieldBurnInFullToolStripMenuItem != null)
        {
            _FieldBurnInFullToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldBurnInFullToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldBurnInFullToolStripMenuItem = value;
        if (_FieldBurnInFullToolStripMenuItem != null)
        {
            _FieldBurnInFullToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldBurnInFullToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldBurnInBorderToolStripMenuItem
{
    get
    {
        return _FieldBurnInBorderToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldBurnInBorderToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = FieldBurnInBorderToolStripMenuItem_Click;
        if (_FieldBurnInBorderToolStripMenuItem != null)
        {
            _FieldBurnInBorderToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldBurnInBorderToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldBurnInBorderToolStripMenuItem = value;
        if (_FieldBurnInBorderToolStripMenuItem != null)
        {
            _FieldBurnInBorderToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldBurnInBorderToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripSeparator ToolStripSeparator26
{
    get
    {
        return _ToolStripSeparator26;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator26 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator25
{
    get
    {
        return _ToolStripSeparator25;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator25 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator27
{
    get
    {
        return _ToolStripSeparator27;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator27 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator28
{
    get
    {
        return _ToolStripSeparator28;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator28 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator30
{
    get
    {
        return _ToolStripSeparator30;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator30 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator31
{
    get
    {
        return _ToolStripSeparator31;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator31 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator33
{
    get
    {
        return _ToolStripSeparator33;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator33 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator32
{
    get
    {
        return _ToolStripSeparator32;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator32 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator34
{
    get
    {
        return _ToolStripSeparator34;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator34 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator35
{
    get
    {
        return _ToolStripSeparator35;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator35 = value;
    }
}

internal virtual ToolStripSeparator ToolStripSeparator36
{
    get
    {
        return _ToolStripSeparator36;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator36 = value;
    }
}

internal virtual ToolStripMenuItem FieldtypedezimalToolStripMenuItem
{
    get
    {
        return _FieldtypedezimalToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypedezimalToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_Dezimal_Click;
        if (_FieldtypedezimalToolStripMenuItem != null)
        {
            _FieldtypedezimalToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypedezimalToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypedezimalToolStripMenuItem = value;
        if (_FieldtypedezimalToolStripMenuItem != null)
        {
            _FieldtypedezimalToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypedezimalToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypeschalterToolStripMenuItem
{
    get
    {
        return _FieldtypeschalterToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypeschalterToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_Schalter_Click;
        if (_FieldtypeschalterToolStripMenuItem != null)
        {
            _FieldtypeschalterToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypeschalterToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypeschalterToolStripMenuItem = value;
        if (_FieldtypeschalterToolStripMenuItem != null)
        {
            _FieldtypeschalterToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypeschalterToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypetasterToolStripMenuItem
{
    get
    {
        return _FieldtypetasterToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypetasterToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_Taster_Click;
        if (_FieldtypetasterToolStripMenuItem != null)
        {
            _FieldtypetasterToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypetasterToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypetasterToolStripMenuItem = value;
        if (_FieldtypetasterToolStripMenuItem != null)
        {
            _FieldtypetasterToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypetasterToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypebitschalterToolStripMenuItem
{
    get
    {
        return _FieldtypebitschalterToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypebitschalterToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_BitSchalter_Click;
        if (_FieldtypebitschalterToolStripMenuItem != null)
        {
            _FieldtypebitschalterToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypebitschalterToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypebitschalterToolStripMenuItem = value;
        if (_FieldtypebitschalterToolStripMenuItem != null)
        {
            _FieldtypebitschalterToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypebitschalterToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypemeldetextToolStripMenuItem
{
    get
    {
        return _FieldtypemeldetextToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypemeldetextToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_MeldeText_Click;
        if (_FieldtypemeldetextToolStripMenuItem != null)
        {
            _FieldtypemeldetextToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypemeldetextToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypemeldetextToolStripMenuItem = value;
        if (_FieldtypemeldetextToolStripMenuItem != null)
        {
            _FieldtypemeldetextToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypemeldetextToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypeanalogbalkenToolStripMenuItem
{
    get
    {
        return _FieldtypeanalogbalkenToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypeanalogbalkenToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_AnalogBalken_Click;
        if (_FieldtypeanalogbalkenToolStripMenuItem != null)
        {
            _FieldtypeanalogbalkenToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypeanalogbalkenToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypeanalogbalkenToolStripMenuItem = value;
        if (_FieldtypeanalogbalkenToolStripMenuItem != null)
        {
            _FieldtypeanalogbalkenToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypeanalogbalkenToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypezeitToolStripMenuItem
{
    get
    {
        return _FieldtypezeitToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypezeitToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_Zeit_Click;
        if (_FieldtypezeitToolStripMenuItem != null)
        {
            _FieldtypezeitToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypezeitToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypezeitToolStripMenuItem = value;
        if (_FieldtypezeitToolStripMenuItem != null)
        {
            _FieldtypezeitToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypezeitToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypedatumToolStripMenuItem
{
    get
    {
        return _FieldtypedatumToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypedatumToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_Datum_Click;
        if (_FieldtypedatumToolStripMenuItem != null)
        {
            _FieldtypedatumToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypedatumToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypedatumToolStripMenuItem = value;
        if (_FieldtypedatumToolStripMenuItem != null)
        {
            _FieldtypedatumToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypedatumToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypeasciistringToolStripMenuItem
{
    get
    {
        return _FieldtypeasciistringToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypeasciistringToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_ASCII_Click;
        if (_FieldtypeasciistringToolStripMenuItem != null)
        {
            _FieldtypeasciistringToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypeasciistringToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypeasciistringToolStripMenuItem = value;
        if (_FieldtypeasciistringToolStripMenuItem != null)
        {
            _FieldtypeasciistringToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypeasciistringToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypekreiszeigerToolStripMenuItem
{
    get
    {
        return _FieldtypekreiszeigerToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypekreiszeigerToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_KreisZeiger_Click;
        if (_FieldtypekreiszeigerToolStripMenuItem != null)
        {
            _FieldtypekreiszeigerToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypekreiszeigerToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypekreiszeigerToolStripMenuItem = value;
        if (_FieldtypekreiszeigerToolStripMenuItem != null)
        {
            _FieldtypekreiszeigerToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypekreiszeigerToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripSeparator ToolStripSeparator37
{
    get
    {
        return _ToolStripSeparator37;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        _ToolStripSeparator37 = value;
    }
}

internal virtual ToolStripMenuItem FieldtypemenuToolStripMenuItem
{
    get
    {
        return _FieldtypemenuToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypemenuToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_Menü_Click;
        if (_FieldtypemenuToolStripMenuItem != null)
        {
            _FieldtypemenuToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypemenuToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypemenuToolStripMenuItem = value;
        if (_FieldtypemenuToolStripMenuItem != null)
        {
            _FieldtypemenuToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypemenuToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypemenüschalterToolStripMenuItem
{
    get
    {
        return _FieldtypemenüschalterToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypemenüschalterToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_MenüSchalter_Click;
        if (_FieldtypemenüschalterToolStripMenuItem != null)
        {
            _FieldtypemenüschalterToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypemenüschalterToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypemenüschalterToolStripMenuItem = value;
        if (_FieldtypemenüschalterToolStripMenuItem != null)
        {
            _FieldtypemenüschalterToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypemenüschalterToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypeapplikationendeToolStripMenuItem
{
    get
    {
        return _FieldtypeapplikationendeToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypeapplikationendeToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_ApplikationEnde_Click;
        if (_FieldtypeapplikationendeToolStripMenuItem != null)
        {
            _FieldtypeapplikationendeToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypeapplikationendeToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypeapplikationendeToolStripMenuItem = value;
        if (_FieldtypeapplikationendeToolStripMenuItem != null)
        {
            _FieldtypeapplikationendeToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypeapplikationendeToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtypeaufrufToolStripMenuItem
{
    get
    {
        return _FieldtypeaufrufToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtypeaufrufToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_Aufruf_Click;
        if (_FieldtypeaufrufToolStripMenuItem != null)
        {
            _FieldtypeaufrufToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldtypeaufrufToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldtypeaufrufToolStripMenuItem = value;
        if (_FieldtypeaufrufToolStripMenuItem != null)
        {
            _FieldtypeaufrufToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldtypeaufrufToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldtyperezeptToolStripMenuItem
{
    get
    {
        return _FieldtyperezeptToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldtyperezeptToolStripMenuItem_MouseMove;
        if (_FieldtyperezeptToolStripMenuItem != null)
        {
            _FieldtyperezeptToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
        }

        _FieldtyperezeptToolStripMenuItem = value;
        if (_FieldtyperezeptToolStripMenuItem != null)
        {
            _FieldtyperezeptToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
        }
    }
}

internal virtual ToolStripMenuItem FieldrezeptrezeptladenToolStripMenuItem
{
    get
    {
        return _FieldrezeptrezeptladenToolStripMenuItem;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    set
    {
        MouseEventHandler eventMouseMoveEventHandler = FieldrezeptrezeptladenToolStripMenuItem_MouseMove;
        EventHandler eventClickEventHandler = newField_RezeptLaden_Click;
        if (_FieldrezeptrezeptladenToolStripMenuItem != null)
        {
            _FieldrezeptrezeptladenToolStripMenuItem.MouseMove -= eventMouseMoveEventHandler;
            _FieldrezeptrezeptladenToolStripMenuItem.Click -= eventClickEventHandler;
        }

        _FieldrezeptrezeptladenToolStripMenuItem = value;
        if (_FieldrezeptrezeptladenToolStripMenuItem != null)
        {
            _FieldrezeptrezeptladenToolStripMenuItem.MouseMove += eventMouseMoveEventHandler;
            _FieldrezeptrezeptladenToolStripMenuItem.Click += eventClickEventHandler;
        }
    }
}
}
}
