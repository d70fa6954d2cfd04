/*
 * Registers and manages a Windows service named LorbeLor when installer tools such as InstallUtil
 * find this class through the RunInstaller attribute. The constructor makes sure an event log
 * source exists, then sets up a process installer for the account and a service installer for the
 * name, display text and start mode. It also hooks two handlers. After install, the service is
 * switched to delayed automatic start in the registry and then started. Before uninstall, the
 * service is stopped so it can be removed.
 */
using System;
using System.Configuration.Install;

using System.ComponentModel;
using System.ServiceProcess;

namespace LorbeLor
{
    // Make sure this attribute is applied!
    [System.ComponentModel.RunInstallerAttribute(true)]
    public class LorbeLorInstaller : System.Configuration.Install.Installer
    {
        ///<summary>
        /// Required designer variable.
        ///</summary>
        private System.ComponentModel.IContainer components = null;

        public LorbeLorInstaller()
        {
            InitializeComponent();
            ServiceProcessInstaller serviceProcessInstaller =
                                new ServiceProcessInstaller();
            ServiceInstaller serviceInstaller = new ServiceInstaller();

            // EventLog.SourceExists()
            // must be run as administrator
            if (!System.Diagnostics.EventLog.SourceExists("LorbeLor"))
            {
                System.Diagnostics.EventLog.CreateEventSource("LorbeLor", "Application");
            }

            //set the privileges
            serviceProcessInstaller.Account = ServiceAccount.LocalSystem;
            // LocalSystem needs no credentials, so Username and Password stay null.
            serviceProcessInstaller.Username = null;
            serviceProcessInstaller.Password = null;
            serviceInstaller.DisplayName = "Contoso FEP FE Import Service";
            serviceInstaller.Description = "Contoso Invoice Dash Board Service inserimeno FE";
            // AfterInstall runs once the install phase has created the service's registry key and
            // service entry, which the handler needs in order to edit and start it.
            serviceInstaller.AfterInstall += new System.Configuration.Install.InstallEventHandler(serviceInstaller_AfterInstall);            
            serviceInstaller.BeforeUninstall += new System.Configuration.Install.InstallEventHandler(serviceInstaller_BeforeUninstall);


            // Automatic here, together with DelayedAutostart set to 1 in the AfterInstall handler,
            // gives the "Automatic (Delayed Start)" mode.
            serviceInstaller.StartType = System.ServiceProcess.ServiceStartMode.Automatic;

            serviceInstaller.ServiceName = "LorbeLor";
            // Both installers must be in Installers, or the base Installer will never run them
            // during install and uninstall.
            this.Installers.Add(serviceProcessInstaller);
            this.Installers.Add(serviceInstaller);
        }

        void serviceInstaller_BeforeUninstall(object sender, InstallEventArgs e)
        {
            ServiceController sc = new ServiceController("LorbeLor");
            // If the service cannot be stopped, Stop throws InvalidOperationException, which is
            // swallowed so uninstall still goes on. WaitForStatus has no timeout here, so it
            // blocks until the service reports Stopped.
            if (sc.Status != ServiceControllerStatus.Stopped)
            {
                try
                {
                    sc.Stop();
                    sc.WaitForStatus(ServiceControllerStatus.Stopped);
                }
                catch (System.InvalidOperationException)
	            {
	            }
            }
            if(sc!=null)
                sc.Close();
        }

        private void serviceInstaller_AfterInstall(object sender, InstallEventArgs e)
        {           
            string sKeyName = "LorbeLor";
            // The key is opened writable. If it is missing, OpenSubKey returns null and the
            // delayed-start flag is not set.
            Microsoft.Win32.RegistryKey hives = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("System\\CurrentControlSet\\Services\\" + sKeyName, true);
            if (hives != null)
            {
                hives.SetValue("DelayedAutostart", 1, Microsoft.Win32.RegistryValueKind.DWord);
            }

            ServiceController sc = new ServiceController("LorbeLor");
            // A start failure (InvalidOperationException) or no Running status within 30 seconds
            // (TimeoutException) is swallowed, so the install still succeeds when the service
            // fails to start.
            if (sc.Status != ServiceControllerStatus.Running)
            {
                try
                {
                    sc.Start();
                    // Waits at most 30 seconds for Running, so a service that stops while starting
                    // does not hold the installer.
                    sc.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30));
                }
                catch (System.InvalidOperationException)
                {
                }
                catch (System.ServiceProcess.TimeoutException)
                {
                }
            }
        }

        ///<summary>
        /// Clean up any resources being used.
        ///</summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        #endregion
    }
}
