// Example: opens DxPlay's clip player form, the way another program would.
using System;
using System.Windows.Forms;

static class Program
{
    [STAThread]
    static void Main()
    {
        Application.Run(new DxPlay.formPlayback());
    }
}
