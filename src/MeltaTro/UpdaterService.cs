/*
 * Wraps the AppLife UpdateController, configuring it once in the constructor and exposing update
 * checks, downloads, validation and last-update information as virtual members that a derived
 * class can replace. Updates are exposed by their versions: AllUpdates projects the versions out,
 * and the CurrentUpdate setter maps a version back to the first matching update, or to null when
 * none matches. Each of the three last-update properties reads the stored last-update information
 * afresh.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Kjs.AppLife.Update.Controller;
using Newtonsoft.Json;

namespace MeltaTro
{
    public class UpdaterService
    {
        private UpdateController mUpdateController;

        /// <summary>
        /// An empty updateLocation keeps the usual download address.
        /// </summary>
        public UpdaterService(string updateLocation = null)
        {
            mUpdateController = new UpdateController();
            mUpdateController.EnableAutoChaining = false;
            mUpdateController.AutoDetectProxy = true;
            mUpdateController.CustomHttpHeaders.Add("Accept-Encoding", "gzip, deflate");
            mUpdateController.UpdateLocation = string.IsNullOrEmpty(updateLocation) ? "https://downloads.example/desktop-downloads/updates" : updateLocation;
            mUpdateController.ApplicationId = new Guid("00000000-0000-0000-0000-000000000000");
            mUpdateController.PublicKeyToken = @"<RSAKeyValue><Modulus>k2K8GcQ9tw/CngQE1FDHLDXi4N4/G12o1XPfpD08A9Dhc/Cj7R/3Vnt0G5QUh+VDP1BwgRCwcVvNUTPeLMVlPjm69MwZuCqq2Pu6IA2NkRClq1kTY7z/FzQBGOH1gZ5m7VJvLzRd8x9xN162Valv/15gJggwr+v4rgv5Lnffj/s=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>";
            mUpdateController.UseHostAssemblyVersion = true;
            mUpdateController.ElevationType = UpdateElevationType.Never;
        }

        public virtual bool ValidateUpdate()
        {
            return mUpdateController.ValidateUpdate();
        }

        public virtual void ApplyUpdate()
        {
            // The update is applied without exiting or restarting the running process.
            var options = ApplyUpdateOptions.DontExitOnUpdate | ApplyUpdateOptions.ElevateIfNeeded | ApplyUpdateOptions.DontRestart;
            mUpdateController.ApplyUpdate(options);
        }

        public virtual bool CheckForUpdate()
        {
            return mUpdateController.CheckForUpdate();
        }

        public virtual IEnumerable<Version> AllUpdates
        {
            get
            {
                // Select is deferred, so the versions are read from the controller's update list
                // when the result is enumerated.
                return mUpdateController.AllUpdates == null ? null : mUpdateController.AllUpdates.Select(u => u.Version);
            }
        }

        public virtual Version CurrentUpdate
        {
            get
            {
                return mUpdateController.CurrentUpdate == null ?
                    null : mUpdateController.CurrentUpdate.Version;
            }
            set
            {
                mUpdateController.CurrentUpdate = (from u in mUpdateController.AllUpdates
                                                   where u.Version == value
                                                   select u).FirstOrDefault();
            }
        }

        public virtual void DownloadUpdate()
        {
            mUpdateController.DownloadUpdate();
        }

        public virtual bool CurrentUpdateIsDownloaded
        {
            get
            {
                // Requires CurrentUpdate to be set first; Updater.DownloadUpdate selects it before
                // reading this property.
                return mUpdateController.CurrentUpdate.IsDownloaded;
            }
        }

        public virtual bool LastUpdateWasError
        {
            get
            {
                var lastUpdateInformation = mUpdateController.ReadLastUpdateInformation();
                // True only when the information exists and its result is recorded as Failed; a
                // missing or unset result counts as no error.
                return lastUpdateInformation != null && 
                    lastUpdateInformation.Result.HasValue && 
                    lastUpdateInformation.Result.Value == UpdateResult.Failed;
            }
        }

        public virtual string LastErrorText
        {
            get
            {
                var lastUpdateInformation = mUpdateController.ReadLastUpdateInformation();
                if (lastUpdateInformation == null) return null;

                return lastUpdateInformation.ErrorText;
            }
        }

        public virtual DateTime LastErrorTimeUTC
        {
            get
            {
                var lastUpdateInformation = mUpdateController.ReadLastUpdateInformation();
                // With no information, DateTime.MinValue puts the five-hour mark in the past, so
                // MonitorUpdater falls back to its half-minute wait.
                if (lastUpdateInformation == null) return DateTime.MinValue;

                return lastUpdateInformation.CompletedTime;
            }
        }
    }

    public enum UpdaterStatus
    {
        /// <summary>
        /// Idle is 0, and each later value counts up by one, ending with Error at 7.
        /// </summary>
        Idle = 0,
        NoUpdateAvailable,
        Checking,
        Downloading,
        ReadyToApply,
        ApplyingUpdate,
        NoConnectivity,
        Error,
    }

    public class VersionResponse
    {
        /// <summary>
        /// Maps the JSON property "version"; null and default values are left out when serializing.
        /// </summary>
        [JsonProperty("version", NullValueHandling = NullValueHandling.Ignore, DefaultValueHandling = DefaultValueHandling.Ignore)]
        public string Version { get; set; }
    }


}
