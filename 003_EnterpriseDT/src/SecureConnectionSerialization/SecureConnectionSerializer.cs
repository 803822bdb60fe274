namespace SecureConnectionSerialization {
    using System;
    using System.CodeDom;
    using System.ComponentModel.Design.Serialization;
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Net.Ftp.Ssl;
    using DesignerSerializerSupport;

    /// <summary>
    /// Secure FTP connection code serializer
    /// </summary>
    [System.Obsolete("This component is no longer supported.")]
    internal class SecureConnectionSerializer : DesignerSerializerBase {

        /// <summary>
        /// Deserialize the object
        /// </summary>
        /// <param name="manager">Serialization manager</param>
        /// <param name="codeObject">Expression of the object</param>
        /// <returns>The configuration object</returns>
        public override object Deserialize(IDesignerSerializationManager manager, object codeObject) {
            CodeDomSerializer baseClassSerializer;
            // The ExFTPConnection serializer writes the standard statements first; certificate
            // statements are then appended after them.
            baseClassSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(ExFTPConnection), typeof(CodeDomSerializer));
            return baseClassSerializer.Deserialize(manager, codeObject);
        }


        /// <summary>
        /// Serialize the connection as code
        /// </summary>
        /// <param name="manager">Serialization manager</param>
        /// <param name="value">Connection as an object</param>
        /// <returns>The serialized code object</returns>
        public override object Serialize(IDesignerSerializationManager manager, object value) {
            CodeDomSerializer baseClassSerializer;
            baseClassSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(ExFTPConnection), typeof(CodeDomSerializer));
            object codeObject = baseClassSerializer.Serialize(manager, value);
            try {
                // Only a statement collection gets the extra certificate code; any other result is
                // returned as the base serializer produced it.
                if (codeObject is CodeStatementCollection) {
                    CodeStatementCollection statements = (CodeStatementCollection)codeObject;
                    // If value is not a SecureFTPConnection this cast throws, the error is
                    // reported below and the base statements are still returned.
                    SecureFTPConnection secureConn = (SecureFTPConnection)value;

                    //Get right hand side for the local variable that has been declared to build this FTP connection
                    CodeExpression left = SerializeCreationExpression(manager, value);

                    //are client or server certificates set?
                    if (secureConn.ClientCertificate != null)
                        AddClientCertificate(secureConn, statements, left);
                    if (secureConn.ServerValidationCertificate != null)
                        AddServerValidationCertificate(secureConn, statements, left);
                }
            }
            catch (Exception ex) {
                // Errors go to the designer through the manager instead of propagating, so the
                // base output is kept.
                manager.ReportError(ex);
            }
            return codeObject;
        }

        /// <summary>
        /// Adds the client certificate, automatically working out the type of
        /// the cert file. The statements are added to the end of the existing list.
        /// </summary>
        /// <param name="conn">FTP connection</param>
        /// <param name="statements">Statement list to append to</param>
        /// <param name="left">Expression representing FTP connection instance</param>
        private void AddClientCertificate(SecureFTPConnection conn, CodeStatementCollection statements,
            CodeExpression left) {
            // get the cert from the conn object
            SSLFTPCertificate cert = conn.ClientCertificate;

            CodeExpression[] createParams = null;
            string createMethodName = null;

            // The extension match ignores case, since "client.Pem" becomes "CLIENT.PEM". Only
            // .CER, .PEM and .PFX are recognised, and only PFX also passes the file password.
            if (cert.CertFile.ToUpper().EndsWith(".CER")) {
                createMethodName = "CreateFromCER";
                createParams = new CodeExpression[] {
                    new CodePrimitiveExpression(cert.CertFile)
                };
            }
            else if (cert.CertFile.ToUpper().EndsWith(".PEM")) {
                createMethodName = "CreateFromPEM";
                createParams = new CodeExpression[] {
                    new CodePrimitiveExpression(cert.CertFile)
                };
            }
            else if (cert.CertFile.ToUpper().EndsWith(".PFX")) {
                createMethodName = "CreateFromPFX";
                createParams = new CodeExpression[] {
                    new CodePrimitiveExpression(cert.CertFile), 
                    new CodePrimitiveExpression(cert.CertFilePassword)
                };
            }

            // An unrecognised file type produces no certificate code
            if (createMethodName == null)
                return;

            // Create code for new SSLFTPCertificate
            CodeTypeReferenceExpression typereference = new CodeTypeReferenceExpression(typeof(SSLFTPCertificate));
            CodeMethodInvokeExpression createCert = new CodeMethodInvokeExpression(typereference,
                createMethodName, createParams);

            CodePropertyReferenceExpression property = new CodePropertyReferenceExpression(left,
                "ClientCertificate");
            // The assignment has to come before the key call, because AssociatePrivateKey is
            // invoked on the property assigned here. Example output: conn.ClientCertificate =
            // SSLFTPCertificate.CreateFromPEM("c.pem");
            // conn.ClientCertificate.AssociatePrivateKey("k.pem", "pw");
            statements.Add(new CodeAssignStatement(property, createCert));

            // add the associate key expression        
            createParams = new CodeExpression[] {
                    new CodePrimitiveExpression(cert.KeyFile), 
                    new CodePrimitiveExpression(cert.KeyFilePassword)
                };

            // Emitted for every client certificate, whatever its file type, with the key file and
            // key password as stored on the certificate.
            statements.Add(new CodeMethodInvokeExpression(property, "AssociatePrivateKey",
                createParams));
        }

        /// <summary>
        /// Adds the server validation certificate, automatically working out the type of
        /// the cert file. The statements are added to the end of the existing list.
        /// </summary>
        /// <param name="conn">FTP connection</param>
        /// <param name="statements">Statement list to append to</param>
        /// <param name="left">Expression representing FTP connection instance</param>
        private void AddServerValidationCertificate(SecureFTPConnection conn, CodeStatementCollection statements,
            CodeExpression left) {
            // get the cert from the conn object
            SSLFTPCertificate cert = conn.ServerValidationCertificate;

            CodeExpression[] createParams = null;
            string createMethodName = null;
            // Server validation recognises only .CER and .PEM, with no password argument.
            if (cert.CertFile.ToUpper().EndsWith(".CER")) {
                createMethodName = "CreateFromCER";
                createParams = new CodeExpression[] {
                    new CodePrimitiveExpression(cert.CertFile)
                };
            }
            else if (cert.CertFile.ToUpper().EndsWith(".PEM")) {
                createMethodName = "CreateFromPEM";
                createParams = new CodeExpression[] {
                    new CodePrimitiveExpression(cert.CertFile)
                };
            }

            // An unrecognised file type produces no certificate code
            if (createMethodName == null)
                return;

            // Create code for new SSLFTPCertificate
            CodeTypeReferenceExpression typereference = new CodeTypeReferenceExpression(typeof(SSLFTPCertificate));
            CodeMethodInvokeExpression createCert = new CodeMethodInvokeExpression(typereference,
                createMethodName, createParams);

            CodePropertyReferenceExpression property = new CodePropertyReferenceExpression(left,
                "ServerValidationCertificate");

            // Only the assignment is emitted here; no private key is associated with a server
            // validation certificate.
            statements.Add(new CodeAssignStatement(property, createCert));
        }
    } // end of SecureConnectionSerializer
} // end of SecureConnectionSerialization
