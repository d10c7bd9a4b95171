using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Navigation;
using NordeDor.Common;
using NordeDor.ElviLio;

namespace NordeDor.ElviLio.WPFUtilities
{
    /// <summary>
    /// Interaction logic for wpfSignOn.xaml
    /// </summary>
    public partial class wpfSignOn : UserControl
    {
        #region events
        public delegate void SignOnClickEventHandler();
        public event SignOnClickEventHandler SignOnClick = null;

        public delegate void NewUserClickEventHandler();
        public event NewUserClickEventHandler NewUserClick = null;

        public delegate void CommunicationSettingsClickEventHandler();
        public event CommunicationSettingsClickEventHandler CommunicationSettingsClick = null;
        #endregion

        #region methods

        public wpfSignOn()
        {
            InitializeComponent();

            double dpi = InkSpaceConversion.DPI;

            // Scale the canvas at the correct rate to disregard the current screen DPI settings,
            // anything that is wrapped in the canvas will be sufficiently scaled.

            ScaleTransform sizeScale = new System.Windows.Media.ScaleTransform(96 / dpi, 96 / dpi);
            // scale around the center of the control
            sizeScale.CenterX = 0.5;
            sizeScale.CenterY = 0.5;

            ContentCanvas.RenderTransform = sizeScale;
        }
        
        private void hypNewUser_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            // Raise an event indicating that the user is requesting to create a new user account.
            if (NewUserClick != null) NewUserClick();

            // Marks navigation handled so the about:blank NavigateUri in the XAML is never opened.
            e.Handled = true;
        }

        private void hypCommunicationSettings_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            // Raise an event indicating that the user is requesting to communication settings page.
            if (CommunicationSettingsClick != null) CommunicationSettingsClick();

            // As above, the hyperlink only raises the event and never navigates.
            e.Handled = true;
        }
        
        private void btnSignOn_Click(object sender, RoutedEventArgs e)
        {
            // Raise an event indicating that the user has clicked the sign on button.
            if (SignOnClick != null) SignOnClick();
        }

        /// <summary>
        /// Enabels the hyperlink for new users.
        /// </summary>
        /// <param name="valueIn">Boolean indicating if the user should be able to create a new user account.</param>
        public void SetNewUserEnabled(bool valueIn)
        {
            lnkNewUser.IsEnabled = valueIn;
        }

        /// <summary>
        /// Focuses the username text box.
        /// </summary>
        public void SetTxtUserNameFocus()
        {
            txtUserName.Focus();
        }

        /// <summary>
        /// Selects the username text box for editing.
        /// </summary>
        public void SelectTxtUserName()
        {
            // SelectAll on empty text has nothing to select.
            if (!String.IsNullOrEmpty(txtUserName.Text))
                txtUserName.SelectAll();
        }

        /// <summary>
        /// Focuses the password textbox.
        /// </summary>
        public void SetTxtPasswordFocus()
        {
            txtPassword.Focus();
        }

        /// <summary>
        /// Selects the password text box for editing.
        /// </summary>
        public void SelectTxtPassword()
        {
            if (!String.IsNullOrEmpty(txtPassword.Password))
                txtPassword.SelectAll();
        }
        #endregion

        #region properties

        public string UserName 
        {
            get { return txtUserName.Text.Trim(); }
            set { txtUserName.Text = value; }
        }

        public string Password
        {
            // Leading and trailing spaces in the password are removed, so a password that relies
            // on them cannot be entered exactly.
            get { return txtPassword.Password.Trim(); }
            set { txtPassword.Password = value; }
        }
        #endregion
    }
}
