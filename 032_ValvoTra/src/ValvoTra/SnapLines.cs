/*
 * Draws coloured guide lines on a host control while a mouse button is held on one of the
 * registered controls, marking other registered controls that share a left, right, top or bottom
 * coordinate with it. Pressing a registered control flags it in the dictionary and starts the
 * background worker; releasing it clears the flag and requests cancellation. The worker rescans
 * the pairs in a loop until cancellation is requested, drawing through CreateGraphics on the host
 * control.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace ValvoTra
{
    class SnapLines
    {
        /// <summary>
        /// Holds the registered controls in the order they were added; the worker walks this list
        /// by index.
        /// </summary>
        private List<Control> myControls;
        /// <summary>
        /// True while the mouse is down on that control. Every control in myControls gets its entry
        /// here in AddControl, and only those controls have the mouse handlers, so all lookups find
        /// a key.
        /// </summary>
        private Dictionary<Control, bool> myControlsDict;
        /// <summary>
        /// DoWork runs on a thread-pool thread, separate from the UI thread that raises the mouse
        /// events.
        /// </summary>
        private BackgroundWorker myThread;
        private Control myControl;

        public SnapLines(Control aControlToPaintOn)
        {
            myControl = aControlToPaintOn;
            myControls = new List<Control>();
            myControlsDict = new Dictionary<Control, bool>();
            myThread = new BackgroundWorker();
            myThread.WorkerSupportsCancellation = true;
            myThread.DoWork += new DoWorkEventHandler(myThread_DoWork);
        }

        public void myThread_DoWork(object sender, DoWorkEventArgs e)
        {
            Control myCurrentControl = new Control();
            // Repeats until Stop or AddControl calls CancelAsync. Only flagged controls are
            // compared, each one against every other registered control.
            while(!myThread.CancellationPending)
            {
                for(int i = 0 ; i < myControls.Count ; i++)
                {
                    if(myControlsDict[myControls[i]] == true)
                    {
                        for (int j = 0; j < myControls.Count; j++)
                        {
                            if (myControls[i] != myControls[j])
                            {
                                if (myControls[i].Left == myControls[j].Left && myControls[i].Left > 0)
                                {
                                    using (Pen myPen = new Pen(Color.Blue, 2))
                                    using (Graphics myGraphics = myControl.CreateGraphics())
                                    if (myGraphics != null)
                                    {
                                        myGraphics.DrawLine(myPen, new Point(myControls[i].Left - 3, myControls[i].Top),
                                            new Point(myControls[j].Left - 3, myControls[j].Top));
                                        myControl.Invalidate();
                                    }

                                }
                                if (myControls[i].Right == myControls[j].Right && myControls[i].Right > 0)
                                {
                                    using (Pen myPen = new Pen(Color.YellowGreen, 2))
                                    using (Graphics myGraphics = myControl.CreateGraphics())
                                    if (myGraphics != null)
                                    {
                                        myGraphics.DrawLine(myPen, new Point(myControls[i].Right + 3, myControls[i].Top),
                                            new Point(myControls[j].Right + 3, myControls[j].Top));
                                        myControl.Invalidate();
                                    }
                                }
                                // Top and bottom matches draw 3 pixels above or below the edges,
                                // running between the two controls' Left positions; right-edge
                                // matches draw at Right + 3.
                                if (myControls[i].Top == myControls[j].Top && myControls[i].Top > 0)
                                {
                                    using (Pen myPen = new Pen(Color.Red, 2))
                                    using (Graphics myGraphics = myControl.CreateGraphics())
                                    if (myGraphics != null)
                                    {
                                        myGraphics.DrawLine(myPen, new Point(myControls[i].Left, myControls[i].Top - 3),
                                            new Point(myControls[j].Left, myControls[j].Top - 3));
                                        myControl.Invalidate();
                                    }
                                }
                                if (myControls[i].Bottom == myControls[j].Bottom && myControls[i].Bottom > 0)
                                {
                                    using (Pen myPen = new Pen(Color.Yellow, 2))
                                    using (Graphics myGraphics = myControl.CreateGraphics())
                                    if (myGraphics != null)
                                    {
                                        myGraphics.DrawLine(myPen, new Point(myControls[i].Left, myControls[i].Bottom + 3),
                                            new Point(myControls[j].Left, myControls[j].Bottom + 3));
                                        myControl.Invalidate();
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Requests cancellation of a running scan, then registers the control as not pressed and
        /// hooks its mouse events. Adding the same control twice makes Dictionary.Add throw.
        /// </summary>
        public void AddControl(Control aControl)
        {
            myThread.CancelAsync();
            myControls.Add(aControl);
            myControlsDict.Add(aControl, false);
            aControl.MouseDown += new MouseEventHandler(aControl_MouseDown);
            aControl.MouseUp += new MouseEventHandler(aControl_MouseUp);
        }

        public void aControl_MouseUp(object sender, MouseEventArgs e)
        {
            Control myCurrentControl = (Control)sender;
            myControlsDict[myCurrentControl] = false;
            Stop();
        }

        public void aControl_MouseDown(object sender, MouseEventArgs e)
        {
            Control myCurrentControl = (Control)sender;
            myControlsDict[myCurrentControl] = true;
            Start();
        }

        private void Stop()
        {
            myThread.CancelAsync();
        }
        /// <summary>
        /// Starts the scan only when the worker is idle, because RunWorkerAsync throws on a busy
        /// BackgroundWorker.
        /// </summary>
        private void Start()
        {
            if(!myThread.IsBusy)
                myThread.RunWorkerAsync();
        }
    }
}
