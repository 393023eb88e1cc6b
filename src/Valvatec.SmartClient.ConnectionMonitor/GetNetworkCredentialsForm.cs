/*
 * Shows a modal dialog that gathers a username, password and optional domain into a
 * NetworkCredential. The constructor takes its title from the application settings and its icon
 * from the entry assembly, and stores whether the domain field should be shown. The Load handler
 * then hides that field if it is not wanted. OK checks the input, builds NewCredentials and closes
 * with DialogResult.OK, while Cancel leaves NewCredentials null. Callers read NewCredentials after
 * ShowDialog returns OK.
 */
using System;
using System.ComponentModel;
using System.Drawing;

using System.Net;
using System.Windows.Forms;
using System.Reflection;

namespace Valvatec.SmartClient.ConnectionMonitor
{
	public class GetNetworkCredentialsForm : System.Windows.Forms.Form
	{
		#region " Windows Form Designer generated code "

		/// <summary>
		/// Passing false hides the domain prompt and box once the form loads.
		/// </summary>
		public GetNetworkCredentialsForm(bool pPromptForDomain)
			: base()
		{
			//This call is required by the Windows Form Designer.
			InitializeComponent();
			// If no icon can be extracted, the form keeps the icon set by InitializeComponent.
			System.Drawing.Icon entryIcon = System.Drawing.Icon.ExtractAssociatedIcon(Assembly.GetEntryAssembly().Location);
			if (Valvatec.SmartClient.ConnectionMonitor.Properties.Settings.Default["webProxyCredentialsFormHeader"] != null)
			{
				this.Text = Valvatec.SmartClient.ConnectionMonitor.Properties.Settings.Default["webProxyCredentialsFormHeader"].ToString();
			}
			
			if (entryIcon != null)
			{
				this.Icon = entryIcon;
			}
			
			this.Load += new System.EventHandler(this.GetNetworkCredentialsForm_Load);
			// Storing the flag after wiring Load is fine, because Load fires only when the form is
			// first shown.
			mPromptForDomain = pPromptForDomain;
		}

		//Form overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if ((components != null))
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		internal System.Windows.Forms.TextBox txtUser;
		internal System.Windows.Forms.TextBox txtPassword;
		internal System.Windows.Forms.TextBox txtDomain;
		internal System.Windows.Forms.Button cmdOk;
		internal System.Windows.Forms.Button cmdCancel;
		internal System.Windows.Forms.Label uiLblUsernamePrompt;
		internal System.Windows.Forms.Label uiLblPasswordPrompt;
		internal System.Windows.Forms.Label uiLblInstructions1;
		internal System.Windows.Forms.Label uiLblDomainPrompt;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Valvatec.SmartClient.ConnectionMonitor.GetNetworkCredentialsForm));
			this.uiLblInstructions1 = new System.Windows.Forms.Label();
			this.txtUser = new System.Windows.Forms.TextBox();
			this.uiLblUsernamePrompt = new System.Windows.Forms.Label();
			this.uiLblPasswordPrompt = new System.Windows.Forms.Label();
			this.txtPassword = new System.Windows.Forms.TextBox();
			this.uiLblDomainPrompt = new System.Windows.Forms.Label();
			this.txtDomain = new System.Windows.Forms.TextBox();
			this.cmdOk = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.Label1 = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// uiLblInstructions1
			// 
			resources.ApplyResources(this.uiLblInstructions1, "uiLblInstructions1");
			this.uiLblInstructions1.ForeColor = System.Drawing.SystemColors.ActiveCaption;
			this.uiLblInstructions1.Name = "uiLblInstructions1";
			// 
			// txtUser
			// 
			resources.ApplyResources(this.txtUser, "txtUser");
			this.txtUser.Name = "txtUser";
			// 
			// uiLblUsernamePrompt
			// 
			resources.ApplyResources(this.uiLblUsernamePrompt, "uiLblUsernamePrompt");
			this.uiLblUsernamePrompt.Name = "uiLblUsernamePrompt";
			// 
			// uiLblPasswordPrompt
			// 
			resources.ApplyResources(this.uiLblPasswordPrompt, "uiLblPasswordPrompt");
			this.uiLblPasswordPrompt.Name = "uiLblPasswordPrompt";
			// 
			// txtPassword
			// 
			resources.ApplyResources(this.txtPassword, "txtPassword");
			this.txtPassword.Name = "txtPassword";
			// 
			// uiLblDomainPrompt
			// 
			resources.ApplyResources(this.uiLblDomainPrompt, "uiLblDomainPrompt");
			this.uiLblDomainPrompt.Name = "uiLblDomainPrompt";
			// 
			// txtDomain
			// 
			resources.ApplyResources(this.txtDomain, "txtDomain");
			this.txtDomain.Name = "txtDomain";
			// 
			// cmdOk
			// 
			resources.ApplyResources(this.cmdOk, "cmdOk");
			this.cmdOk.Name = "cmdOk";
			this.cmdOk.Click += new System.EventHandler(this.cmdOk_Click);
			// 
			// cmdCancel
			// 
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.cmdCancel, "cmdCancel");
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// Label1
			// 
			resources.ApplyResources(this.Label1, "Label1");
			this.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption;
			this.Label1.Name = "Label1";
			// 
			// GetNetworkCredentialsForm
			// 
			this.AcceptButton = this.cmdOk;
			resources.ApplyResources(this, "$this");
			this.CancelButton = this.cmdCancel;
			this.Controls.Add(this.Label1);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.cmdOk);
			this.Controls.Add(this.txtDomain);
			this.Controls.Add(this.txtPassword);
			this.Controls.Add(this.txtUser);
			this.Controls.Add(this.uiLblDomainPrompt);
			this.Controls.Add(this.uiLblPasswordPrompt);
			this.Controls.Add(this.uiLblUsernamePrompt);
			this.Controls.Add(this.uiLblInstructions1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "GetNetworkCredentialsForm";
			this.ShowInTaskbar = false;
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		/// <summary>
		/// Stays null until OK succeeds.
		/// </summary>
		private System.Net.NetworkCredential m_cred;

		public System.Net.NetworkCredential NewCredentials
		{
			get
			{
				return m_cred;
			}
		}

		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			// Cancel also carries DialogResult.Cancel, so ShowDialog returns Cancel and callers
			// never read these credentials.
			m_cred = null;
			this.Close();
		}

		private void cmdOk_Click(object sender, System.EventArgs e)
		{
			// All three fields are trimmed, so a password of only spaces counts as empty and is
			// rejected below.
			string username = this.txtUser.Text.Trim();
			string password = this.txtPassword.Text.Trim();
			string domain = this.txtDomain.Text.Trim();

			if (username.Length == 0 || password.Length == 0)
			{
				//... invalid value for username or password. Ask again.
				System.Windows.Forms.MessageBox.Show(this, "Please enter a valid value for username and password.", "",
					System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				// Returning here leaves the dialog open so the user can correct the entry.
				return;
			}

			try
			{
				// An empty domain selects the two-argument constructor, so no domain is attached.
				if (domain.Length == 0) //... Domain is not needed.
				{
					m_cred = new System.Net.NetworkCredential(username, password);
				}
				else
				{
					m_cred = new System.Net.NetworkCredential(username, password, domain);
				}
				// Setting DialogResult before Close is what makes ShowDialog return OK to the
				// caller.
				this.DialogResult = DialogResult.OK;
				this.Close();
			}
			catch (System.Exception)
			{
				// If building the credential throws, the dialog stays open with DialogResult
				// unchanged, so the user can try again.
				System.Windows.Forms.MessageBox.Show(this, "There is a problem with the network credentials that you have entered. Please try entering them again." + System.Environment.NewLine + System.Environment.NewLine + "If the problem persists please contact your system administrator.", "",
					System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Always overwritten by the constructor argument.
		/// </summary>
		private bool mPromptForDomain = true;

		private void GetNetworkCredentialsForm_Load(object sender, System.EventArgs e)
		{
			if (!mPromptForDomain)
			{
				uiLblDomainPrompt.Visible = false;
				txtDomain.Visible = false;
			}
		}

        internal System.Windows.Forms.Label Label1;
    }

}
