/*
 * Windows Forms front end for an ADwin device driven through one shared AlreVia.Driver.ADwinSystem
 * object. Form1_Load sets the device number, boots a T9 processor, loads the file in process into
 * process slot 1, and enables Start only if every step succeeds. Start runs that process and
 * enables timer1. Each tick reads all global parameters and shows two of them when parameter 10
 * equals 1. Stop halts the process and the timer. Dispose releases the designer container and then
 * the base form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;


namespace bas_dmo1
{
    //---------------------
    //  Class Form1
    //---------------------
    public class Form1 : System.Windows.Forms.Form
    {

        //-----------------------
        //  Variables 
        //-----------------------
        public int INDEX_PAR_MIN;
        /// <summary>
        /// Parameter numbers used as indexes into the one-based array read in timer1_Tick; the
        /// constructor assigns them.
        /// </summary>
        public int INDEX_PAR_MAX;
        public int INDEX_PAR_10;
        /// <summary>
        /// Full path of the process file that Form1_Load passes to Processes[1].Load.
        /// </summary>
        public string process;

        /// <summary>
        /// The single driver instance used by every handler, so they all act on the same device and
        /// process slot.
        /// </summary>
        private AlreVia.Driver.ADwinSystem aDwinSystem1;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.Label Linfo;
        private System.Windows.Forms.Button BStart;
        private System.Windows.Forms.Button BStop;
        private System.Windows.Forms.Button BQuit;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TextBox TBmax;
        private System.Windows.Forms.TextBox TBmin;
        private System.Windows.Forms.Label Lmin;
        private System.Windows.Forms.Label Lmax;
        private System.ComponentModel.IContainer components;

        //-----------------------
        //   Konstruktor
        //-----------------------
        public Form1()
        {
            try
            {
                // Designer-generierter Code
                // -------------------
                InitializeComponent();

                // ----------------------------------------------------------------------
                // Hier wird alles initialisiert, was zum Programmstart benoetigt wird.
                process         = "C:\\ADwin\\ADbasic\\samples_ADwin\\BAS_DMO1.t91";
                // These are set after InitializeComponent and before any tick can run, because the
                // timer is only enabled by a successful Start, which needs a successful load
                // first.
                INDEX_PAR_MIN   = 1;
                INDEX_PAR_MAX   = 2;
                INDEX_PAR_10    = 10;

            }
            catch
            {
                // Calls the base implementation directly, so the override below and
                // InternalDispose are skipped on this path; the exception is then rethrown
                // unchanged.
                base.Dispose(true);
                throw;
            }
        }


        //-----------------------
        //   Destruktor
        //-----------------------
        void InternalDispose()
        {
            // components stays null if construction failed before InitializeComponent created it.
            if (components != null)
            {
                // This also disposes timer1, which was created inside this container.
                components.Dispose();
            }
        }

        
        //-----------------------
        // Form1 Component Initialisierungs-Funktion (vom Designer
        // im Quelltext generiert).
        void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = null;
            
            this.components = new System.ComponentModel.Container();
            resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            this.aDwinSystem1 = new AlreVia.Driver.ADwinSystem();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.Linfo = new System.Windows.Forms.Label();
            this.BStart = new System.Windows.Forms.Button();
            this.BStop = new System.Windows.Forms.Button();
            this.BQuit = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.Lmax = new System.Windows.Forms.Label();
            this.Lmin = new System.Windows.Forms.Label();
            this.TBmax = new System.Windows.Forms.TextBox();
            this.TBmin = new System.Windows.Forms.TextBox();
            
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            
            // Hier die Form-Objekte: Controls (Textfelder, Panel, Buttons), Timer
            
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            
            this.Linfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.Linfo.Location = new System.Drawing.Point(8, 128);
            this.Linfo.Name = "Linfo";
            this.Linfo.Size = new System.Drawing.Size(233, 15);
            this.Linfo.TabIndex = 0;
            this.Linfo.Text = "Created with C++.Net; .Net Framework 2.0";

            this.BStart.Enabled = false;
            this.BStart.Image = ((System.Drawing.Image)(resources.GetObject("BStart.Image")));
            this.BStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.BStart.Location = new System.Drawing.Point(6, 100);
            this.BStart.Name = "BStart";
            this.BStart.Size = new System.Drawing.Size(75, 23);
            this.BStart.TabIndex = 1;
            this.BStart.Text = "Start";
            this.BStart.UseVisualStyleBackColor = true;
            this.BStart.Click += new System.EventHandler(this.BStart_Click);
            
            this.BStop.Image = ((System.Drawing.Image)(resources.GetObject("BStop.Image")));
            this.BStop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.BStop.Location = new System.Drawing.Point(87, 100);
            this.BStop.Name = "BStop";
            this.BStop.Size = new System.Drawing.Size(75, 23);
            this.BStop.TabIndex = 2;
            this.BStop.Text = "Stop";
            this.BStop.UseVisualStyleBackColor = true;
            this.BStop.Click += new System.EventHandler(this.BStop_Click);

            this.BQuit.Image = ((System.Drawing.Image)(resources.GetObject("BQuit.Image")));
            this.BQuit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.BQuit.Location = new System.Drawing.Point(168, 100);
            this.BQuit.Name = "BQuit";
            this.BQuit.Size = new System.Drawing.Size(75, 23);
            this.BQuit.TabIndex = 3;
            this.BQuit.Text = "Quit";
            this.BQuit.UseVisualStyleBackColor = true;
            this.BQuit.Click += new System.EventHandler(this.BQuit_Click);

            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panel1.Controls.Add(this.Lmax);
            this.panel1.Controls.Add(this.Lmin);
            this.panel1.Controls.Add(this.TBmax);
            this.panel1.Controls.Add(this.TBmin);
            this.panel1.Location = new System.Drawing.Point(8, 8);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(233, 81);
            this.panel1.TabIndex = 4;

            this.Lmax.AutoSize = true;
            this.Lmax.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Lmax.Location = new System.Drawing.Point(132, 8);
            this.Lmax.Name = "Lmax";
            this.Lmax.Size = new System.Drawing.Size(65, 16);
            this.Lmax.TabIndex = 3;
            this.Lmax.Text = "Max value";
            this.Lmax.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            this.Lmin.AutoSize = true;
            this.Lmin.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Lmin.Location = new System.Drawing.Point(8, 8);
            this.Lmin.Name = "Lmin";
            this.Lmin.Size = new System.Drawing.Size(65, 16);
            this.Lmin.TabIndex = 2;
            this.Lmin.Text = "Min value";
            this.Lmin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;

            this.TBmax.BackColor = System.Drawing.Color.Yellow;
            this.TBmax.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TBmax.ForeColor = System.Drawing.Color.Red;
            this.TBmax.Location = new System.Drawing.Point(135, 32);
            this.TBmax.Name = "TBmax";
            this.TBmax.ReadOnly = true;
            this.TBmax.Size = new System.Drawing.Size(81, 29);
            this.TBmax.TabIndex = 1;
            this.TBmax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            
            this.TBmin.BackColor = System.Drawing.Color.Yellow;
            this.TBmin.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TBmin.ForeColor = System.Drawing.Color.Red;
            this.TBmin.Location = new System.Drawing.Point(11, 32);
            this.TBmin.Name = "TBmin";
            this.TBmin.ReadOnly = true;
            this.TBmin.Size = new System.Drawing.Size(81, 29);
            this.TBmin.TabIndex = 0;
            this.TBmin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(249, 144);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.BQuit);
            this.Controls.Add(this.BStop);
            this.Controls.Add(this.BStart);
            this.Controls.Add(this.Linfo);
            this.Name = "Form1";
            this.Text = "ADwin - Bas_dmo1 - V1.0";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
        }


        //------------------------------
        //  BStart_Click
        //  Launch the process on ButtonBStart - Click
        //------------------------------
        private void BStart_Click(System.Object sender, System.EventArgs e)
        {
            // The buttons switch before Start is tried and are restored if it throws, so after a
            // failure Start is enabled and Stop is not.
            BStop.Enabled = true;
            BStart.Enabled = false;
            try
            {
                
                // Uses slot 1, the same slot Form1_Load loaded.
                aDwinSystem1.Processes[1].Start();
                // The timer starts only after Start returns without an exception.
                timer1.Enabled = true;

                Linfo.ForeColor = System.Drawing.Color.Black;
                Linfo.Text = "Process started succesfully";
            }
            catch (AlreVia.Driver.ADwinSystemException adEx)
            {
                BStop.Enabled = false;
                BStart.Enabled = true;
                System.Windows.Forms.MessageBox.Show(adEx.Message);
            }
       }


        //----------------------
        //  OnLoadForm1
        //  Set event for inittial FormLoad
        //----------------------
        private void Form1_Load(System.Object sender, System.EventArgs e)
        {
            // Assigned before Boot, outside the try, so it is in place for every driver call that
            // follows.
            aDwinSystem1.DeviceNumber = 336;

            try
            {

                // Boot runs before Load. If either throws, the remaining steps are skipped and
                // BStart keeps the disabled state set by the designer, so the process cannot be
                // started in this session.
                aDwinSystem1.Boot(AlreVia.Driver.ProcessorType.T9);
                
                aDwinSystem1.Processes[1].Load(this.process);

                Linfo.ForeColor = System.Drawing.Color.Black;
                Linfo.Text = "Boot and load process successfully";
                BStart.Enabled = true;
            }
            catch (AlreVia.Driver.ADwinSystemException adEx)
            {
                // The same "Boot failed" text is shown whether Boot or Load threw.
                System.Windows.Forms.MessageBox.Show				(adEx.Message);
                Linfo.ForeColor                                   = System.Drawing.Color.Red;
                Linfo.Text                                        = " Boot ADwin System failed!";
            }
        }


        //---------------------
        // Timer_Tick
        // Check event
        //---------------------
        private void timer1_Tick(System.Object sender, System.EventArgs e)
        {
            int[] pArr = null;

            try
            {
                // FirstArrayIndex.One gives indexes that start at one, so the INDEX_PAR_* values
                // are used as parameter numbers. A failure here stops the timer and then shows a
                // message box, so polling resumes only after Stop and then Start are pressed.
                pArr = aDwinSystem1.GetPars(AlreVia.Driver.FirstArrayIndex.One);
                // The boxes change only while parameter 10 is 1; otherwise they keep their last
                // values. Example: parameters 1 = 5, 2 = 90 and 10 = 1 give TBmin "5" and TBmax
                // "90".
                if (pArr[INDEX_PAR_10] == 1)
                {
                    TBmin.Text                                        = pArr[INDEX_PAR_MIN].ToString(); 
                    TBmax.Text                                        = pArr[INDEX_PAR_MAX].ToString();
                   
                }
            }
            catch (AlreVia.Driver.ADwinSystemException adEx)
            {
                timer1.Enabled = false;
                System.Windows.Forms.MessageBox.Show(adEx.Message);
            }
        }


        //---------------------
        // BStop_Click
        // Handle press event for "Stopp the process" - Button
        //---------------------
        private void BStop_Click(System.Object sender, System.EventArgs e)
        {
            
            // The buttons are switched before Stop is tried and are not restored if it throws, so
            // Start stays enabled after a failed stop.
            BStop.Enabled = false;
            BStart.Enabled = true;

            try
            {
                aDwinSystem1.Processes[1].Stop();

                Linfo.ForeColor = System.Drawing.Color.Black;
                Linfo.Text = "Process stopped succesfully";
            }
            catch (AlreVia.Driver.ADwinSystemException adEx)
            {
                System.Windows.Forms.MessageBox.Show(adEx.Message);
            }

            // This sits outside the try, so polling ends even when Stop throws.
            timer1.Enabled = false;
        }

        
        //------------------
        // BQuit_Click
        // Handle press event for "Exit-Program" - Button
        //------------------
        private void BQuit_Click(System.Object sender, System.EventArgs e)
        {
            this.Close();
        }
        
        // Handle event for "cleanup dispose of all class objects)
        //
        // Comment: This is the main Destructor for the Form1 class.
        //          Made as explicit Dispose to overwrite the OO-class (default) dispose event.
        protected override void Dispose(bool disposing)
        {
            // When disposing is false, no managed members are touched and only the base form runs
            // its cleanup.
            if (disposing)
            {
                try
                {
                    InternalDispose();
                }
                finally
                {
                    // The finally block ensures the base form is disposed even if InternalDispose
                    // throws.
                    base.Dispose(true);
                }
            }
            else
            {
                base.Dispose(false);
            }
        }

    }
}
