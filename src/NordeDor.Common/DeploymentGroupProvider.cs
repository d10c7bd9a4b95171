/*
 * Loads, saves and deletes a shared DeploymentGroup, an XML-serialized record holding one Guid, at
 * the file the path provider gives for DeploymentGroup. Reads and writes go through the injected
 * SecretReader and SecretWriter, so tests can substitute them. Get never lets a read failure
 * escape: it logs and returns a fresh group instead.
 */
using System;
using System.Security.Cryptography;
using System.Xml.Serialization;

namespace NordeDor.Common {
    /// <summary>
    /// Provides sharing the deployment group across all apps.
    /// This value relies on code being shared in all NordeDor apps
    /// </summary>
    public class DeploymentGroupProvider {
        private SecretReader reader;
        private SecretWriter writer;
        private NordeDorPathProvider path;

        /// <summary>
        /// Null arguments are replaced with default instances, so the fields are never null after
        /// construction.
        /// </summary>
        public DeploymentGroupProvider(
            SecretReader readerIn = null,
            SecretWriter writerIn = null,
            NordeDorPathProvider pathIn = null
        ) {
            if (readerIn == null) { readerIn = new SecretReader(); }
            if (writerIn == null) { writerIn = new SecretWriter(); }
            if (pathIn == null) { pathIn = new NordeDorPathProvider(); }
            this.reader = readerIn;
            this.writer = writerIn;
            this.path = pathIn;
        }

        public virtual DeploymentGroup Get() {
            string file = path.Get(NordeDorPathProvider.Paths.DeploymentGroup);
            DeploymentGroup group = null;
            
            try {
                group = reader.Read<DeploymentGroup>(file);
            }
            catch(System.IO.FileNotFoundException) {
                Log.WriteFormatted("DeploymentGroup", "no file, falls back to default");
            }
            catch(Exception e) {
                Log.WriteException(e);
            }

            // Covers both caught exceptions and a reader that returns null, so callers always get
            // an object.
            if(group == null) {
                group = new DeploymentGroup();
            }

            Log.WriteFormatted("DeploymentGroup", "loaded");
            return group;
        }

        public virtual void Save(DeploymentGroup group) {
            string file = this.path.Get(NordeDorPathProvider.Paths.DeploymentGroup);
            writer.Write<DeploymentGroup>(group, file);
        }

        /// <summary>
        /// After deletion the next Get falls back to a new default group.
        /// </summary>
        public virtual void Clear() {
            string file = path.Get(NordeDorPathProvider.Paths.DeploymentGroup);
            System.IO.File.Delete(file);
        }
    }

    #region Serialized Objects

    [Serializable()]
    [XmlRoot(ElementName="DPLGRP")]
    public class DeploymentGroup {
        // data fields
        [XmlAttribute(AttributeName="KEY")]
        public Guid Secret { get; set; }
    }

    #endregion
}
