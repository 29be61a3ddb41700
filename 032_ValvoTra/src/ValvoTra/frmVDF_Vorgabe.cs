/*
 * State shared by the dialog's handlers: start text, accepted value, length limit, previous base
 * and previous type.
 */
namespace ValvoTra
{
    public partial class frmVDF_Vorgabe
    {
        private string m_currentValue;
        private string m_Vorgabe;
        private int m_maxChars;
        private ZahlenSystem m_lastBase;
        private VorgabeTyp _lastVarType;
    }
}
