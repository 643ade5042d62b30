using System.Windows.Forms;

namespace GUIBase
{
}
