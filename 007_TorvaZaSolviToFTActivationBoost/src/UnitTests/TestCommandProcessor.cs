using System.ComponentModel;
using System.Security;

using NUnit.Framework;
using NUnit.Mocks;

using Microsoft.Win32;

namespace TorvaZa.SolviTo.FTActivationBoost.UnitTests
{
    // Test harness for CommandProcessor
    [TestFixture]
    public class TestCommandProcessor
    {
        #region Setup
        // All these variables need to be accessed by the helper methods further down...
        private DynamicMock registryOpMock;
        /// <summary>
        /// The file and flex mocks are strict too, so any call on them the test did not expect
        /// fails the test.
        /// </summary>
        private DynamicMock fileOpMock;
        private DynamicMock flexControlMock;

        // Common asserts. Verifies that all the corresponding CommandProcessor functions
        // return the expected shouldcontinue and response parameters.
        private void VerifyResponseValid( bool shouldContinue,
                                          Packet response )
        {
            // Every command except "stop" must keep the service running and answer with a
            // non-empty packet, even when it fails.
            Assert.IsTrue( shouldContinue, "CommandProcessor.ProcessPacket should've returned true." );
            Assert.IsNotNull( response, "CommandProcessor.ProcessPacket returned null in the response." );
            Assert.IsNotEmpty( response.GetBytes(), "CommandProcessor.ProcessPacket returned an empty string in the response." );
        }

        // Common helper method to get a value out of a map.
        private string GetValue( Packet response, string key )
        {
            // Indexing the packet for a missing key gives null here, which this helper turns into
            // an assertion naming the key and the whole packet.
            string result = response[ key ];
            Assert.IsNotNull( result, "The {0} key was not found in the returned packet: \"{1}\"",
                              key, response.ToString() );
            return result;
        }

        // Setup ahead of every test...
        [SetUp]
        public void PerTestSetup()
        {
            // Set up the registry mock
            registryOpMock = new DynamicMock( typeof( IRegistryOp ) );
            // Strict mode makes any call that was not set up with an Expect method fail the test,
            // so each test must declare every registry call it allows.
            registryOpMock.Strict = true;
            // CommandProcessor holds these collaborators in static members, so each test replaces
            // them with new mocks and no expectation carries over from an earlier test.
            CommandProcessor.RegistryOp = registryOpMock.MockInstance as IRegistryOp;

            fileOpMock = new DynamicMock( typeof( IFileOp ) );
            fileOpMock.Strict = true;
            CommandProcessor.FileOp = fileOpMock.MockInstance as IFileOp;

            flexControlMock = new DynamicMock( typeof( IFlexControl ) );
            flexControlMock.Strict = true;
            CommandProcessor.FlexControl = flexControlMock.MockInstance as IFlexControl;
        }
        #endregion

        #region Stop Tests
        [Test]
        public void Test_Stop()
        {
            Packet response;

            Packet request = new Packet();
            request[ "command" ] = "stop";

            // "stop" is the only command here that returns false, and it answers with null rather
            // than a packet.
            bool shouldContinue = CommandProcessor.ProcessPacket( request, out response );
            Assert.IsFalse( shouldContinue,
                            "CommandProcessor.ProcessPacket should've returned false to stop the service." );
            Assert.IsNull( response,
                           "CommandProcessor.ProcessPacket should've returned a response of null for the stop command." );
        }
        #endregion

        #region GetInfo Tests
        [Test]
        public void Test_GetVersion()
        {
            Packet response;

            Packet request = new Packet();
            request[ "command" ] = "getinfo";

            bool shouldContinue = CommandProcessor.ProcessPacket( request, out response );
            Assert.IsTrue( shouldContinue,
                           "CommandProcessor.ProcessPacket should've returned true for the getinfo command." );
            Assert.IsNotNull( response,
                              "CommandProcessor.ProcessPacket returned a response of null for the getinfo command." );

            // Only the presence of a non-empty version is checked, so the test does not depend on
            // the build's version string.
            string version = GetValue( response, "version" );
            Assert.IsNotEmpty( version, "No version information was returned." );
        }
        #endregion

        #region ReadRegKey Tests

        // Helper function to initialize an request packet for reading a registry key
        private Packet ReadRegKeyPacket( string key, string name )
        {
            Packet request = new Packet();
            request[ "command" ] = "readregkey";

            // A null argument leaves the key out of the packet entirely, which is how the
            // "unspecified" error paths are exercised.
            if (key != null)
            {
                request[ "key" ] = key;
            }

            if (name != null)
            {
                request[ "name" ] = name;
            }

            return request;
        }

        /// <summary>
        /// The mock returns the raw registry object and the response must carry its ToString()
        /// form, so non-string values come back as text.
        /// </summary>
        private void Test_ReadReg_Good( string keyPath, string valueName, object testValue )
        {
            // Set up the mock object
            registryOpMock.ExpectAndReturn( "HKLMRead",
                                            testValue,
                                            keyPath, valueName );

            // Do the test
            Packet response;
            bool shouldContinue = CommandProcessor.ProcessPacket( ReadRegKeyPacket( keyPath, valueName ),
                                                                  out response );

            VerifyResponseValid( shouldContinue, response );
            string strResult = GetValue( response, "value" );
            // For the DWORD case this compares against the decimal text of the uint, for example
            // 0x84121001 becomes "2215776257".
            Assert.AreEqual( testValue.ToString(), strResult, "The returned value was incorrect." );

            // ... and verify all the expectations have been met.
            registryOpMock.Verify();
        }

        private void Test_ReadReg_GoodString( string keyPath, string valueName )
        {
            Test_ReadReg_Good( keyPath, valueName, "c:\\foo" );
        }

        private void Test_ReadReg_GoodDword( string keyPath, string valueName )
        {
            // The high bit is set so the value does not fit in an int, which checks that it is not
            // turned negative on the way out.
            uint testValue = 0x84121001;
            Test_ReadReg_Good( keyPath, valueName, testValue );
        }

        /// <summary>
        /// A null from HKLMRead means the value is missing and must map to "error_not_found" rather
        /// than an empty value.
        /// </summary>
        private void Test_ReadReg_NotFound( string keyPath, string valueName )
        {
            // Set up the mock object
            registryOpMock.ExpectAndReturn( "HKLMRead",
                                            null,
                                            keyPath, valueName );

            // Do the test
            Packet response;
            bool shouldContinue = CommandProcessor.ProcessPacket( ReadRegKeyPacket( keyPath, valueName ),
                                                                  out response );

            VerifyResponseValid( shouldContinue, response );
            string strError = GetValue( response, "error" );
            Assert.AreEqual( "error_not_found", strError, "The returned error code was incorrect." );

            // ... and verify all the expectations have been met.
            registryOpMock.Verify();
        }

        // Tests return a disallowed key error if attempt to read a blacklisted key/value pair
        private void Test_ReadReg_DisallowedKeyOrValue( Packet request,
                                                        string expectedErrorCode )
        {
            // Set up the mock object
            registryOpMock.ExpectNoCall( "HKLMRead" );

            // Do the test
            Packet response;
            bool shouldContinue = CommandProcessor.ProcessPacket( request, out response );

            VerifyResponseValid( shouldContinue, response );
            string strError = GetValue( response, "error" );
            Assert.AreEqual( expectedErrorCode, strError, "The returned error code was incorrect." );

            // ... and verify all the expectations have been met.
            registryOpMock.Verify();
        }

        // Various random exceptions thrown by the registry operations...
        private void Test_ReadReg_RegExceptions( string keyPath, string valueName,
                                                 System.Exception exception, string expectedErrorCode )
        {
            // Set up the mock object
            registryOpMock.ExpectAndThrow( "HKLMRead", exception,
                                           keyPath, valueName );

            // Do the test
            Packet response;
            bool shouldContinue = CommandProcessor.ProcessPacket( ReadRegKeyPacket( keyPath, valueName ),
                                                                  out response );

            VerifyResponseValid( shouldContinue, response );
            string strError = GetValue( response, "error" );
            Assert.AreEqual( expectedErrorCode, strError, "The returned error code was incorrect." );

            // ... and verify all the expectations have been met.
            registryOpMock.Verify();
        }

        [Test]
        public void Test_ReadReg_SecurityException()
        {
            Test_ReadReg_RegExceptions( "SOFTWARE\\fenlevio software\\solvito activation", "ICOM", new SecurityException(), "error_security" );
        }

        [Test]
        public void Test_ReadReg_ArgumentException()
        {
            Test_ReadReg_RegExceptions( "SOFTWARE\\fenlevio software\\solvito activation", "Fubar", new System.ArgumentException(), "error_invalid_path" );
        }

        [Test]
        public void Test_ReadReg_UnknownException()
        {
            // Any exception type without its own mapping falls through to "error_unknown".
            Test_ReadReg_RegExceptions( "SOFTWARE\\fenlevio software\\solvito activation", "Oink", new System.PlatformNotSupportedException(), "error_unknown" );
        }

        // This test should get an error_path_unspecified if we don't specify a key.
        [Test]
        public void Test_ReadReg_NoKeySpecified()
        {
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( null, "somename" ), "error_path_unspecified" );
        }

        // This test should get an error_name_unspecified if we don't specify a value to read.
        [Test]
        public void Test_ReadReg_NoValueSpecified()
        {
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( "somekey", null ), "error_name_unspecified" );
        }

        // This test should get an error_disallowed_key because it's reading the
        // wrong flexlm key.
        [Test]
        public void Test_ReadReg_DisallowedKey1()
        {
            // The FLEXlm root is rejected even for a name that is not on any list, so access is
            // limited to the product key and not just to a few blocked names.
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( "SOFTWARE\\FLEXlm License Manager",
                                                                 "BadValue" ),
                                               "error_disallowed_key" );
        }

        // This test should get an error_disallowed_key because it's reading another
        // undesirable subkey.
        [Test]
        public void Test_ReadReg_DisallowedKey2()
        {
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( "SOFTWARE\\FLEXlm License Manager\\Foo",
                                                                 "SomeValue" ),
                                               "error_disallowed_key" );
        }

        // This test should get an error_disallowed_key because it's reading another
        // completely different, undesirable key.
        [Test]
        public void Test_ReadReg_DisallowedKey3()
        {
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( "SOFTWARE\\Microsoft",
                                                                 "SomeValue" ),
                                               "error_disallowed_key" );
        }

        // This test should fail (the LM_LICENSE_FILE value is disallowed)
        [Test]
        public void Test_ReadReg_LM_LICENSE_FILE()
        {
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( "SOFTWARE\\FLEXlm License Manager",
                                                                 "LM_LICENSE_FILE" ),
                                               "error_disallowed_key" );
        }

        // This test should fail (the FLEXSVR_LICENSE_FILE value is disallowed)
        [Test]
        public void Test_ReadReg_FLEXSVR_LICENSE_FILE()
        {
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( "SOFTWARE\\FLEXlm License Manager",
                                                                 "FLEXSVR_LICENSE_FILE" ),
                                               "error_disallowed_key" );
        }

        // This test should pass. The FA key is allowed.
        [Test]
        public void Test_ReadReg_EldeniaKey()
        {
            Test_ReadReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation", "AnyValue" );
        }

        // This test should pass. The FA key is allowed.
        [Test]
        public void Test_ReadReg_EldeniaKeyDefaultValue()
        {
            // An empty name means the key's default value and is accepted, unlike a missing name,
            // which gives "error_name_unspecified".
            Test_ReadReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation", "" );
        }

        // This test should pass. The FA key with a subkey is allowed.
        [Test]
        public void Test_ReadReg_EldeniaSubkey()
        {
            Test_ReadReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation\\SomeSubkey\\AnotherSubkey", "AnyValue" );
        }

        // This test should fail. The service key isn't allowed (it's only used to
        // register services, not licenses).
        [Test]
        public void Test_ReadReg_ServiceKeyLicenseValue()
        {
            // This key sits under the FLEXlm root, so being named after the product does not make
            // it allowed.
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( "SOFTWARE\\FLEXlm License Manager\\SolviTo Activation Service",
                                                                 "License" ),
                                               "error_disallowed_key" );
        }

        // This test should fail. The service key isn't allowed, not even for
        // its default value.
        [Test]
        public void Test_ReadReg_ServiceKeyDefaultValue()
        {
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( "SOFTWARE\\FLEXlm License Manager\\SolviTo Activation Service",
                                                                 "" ),
                                               "error_disallowed_key" );
        }

        // This test should fail. The service key isn't allowed for any value.
        [Test]
        public void Test_ReadReg_ServiceKeyDisallowedValue()
        {
            Test_ReadReg_DisallowedKeyOrValue( ReadRegKeyPacket( "SOFTWARE\\FLEXlm License Manager\\SolviTo Activation Service",
                                                                 "AnyValue" ),
                                               "error_disallowed_key" );
        }

        // This test should fail because it's a FA value that doesn't exist.
        [Test]
        public void Test_ReadReg_MissingValue()
        {
            Test_ReadReg_NotFound( "SOFTWARE\\fenlevio software\\solvito activation", "MissingValue" );
        }

        // This test should pass; a DWORD key, not a string, but we return it as a string.
        [Test]
        public void Test_ReadReg_DwordValue()
        {
            Test_ReadReg_GoodDword( "SOFTWARE\\fenlevio software\\solvito activation", "AnyValue" );
        }

        // This test should pass; the value name looks like XML markup.
        [Test]
        public void Test_ReadReg_XmlLikeData1()
        {
            // Names that look like markup must pass through unchanged, so the packet format has to
            // escape them both ways.
            Test_ReadReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation\\SomeSubkey\\AnotherSubkey", "<foo>" );
        }

        // This test should pass; the value name looks like XML markup.
        [Test]
        public void Test_ReadReg_XmlLikeData2()
        {
            Test_ReadReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation\\SomeSubkey\\AnotherSubkey", "</packet>" );
        }

        // This test should pass with non-ASCII chars in a FT key.
        [Test]
        public void Test_ReadReg_Unicode()
        {
            // Key and name may hold non-ASCII text and must reach the registry call unchanged.
            Test_ReadReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation\\ChineseSetting",
                                     "快速棕色狐狸" );
        }

        #endregion

        #region WriteRegKey Tests

        // Helper function to initialize an request packet for writing a registry key
        private Packet WriteRegKeyPacket( string key, string name,
                                          string value, string kind )
        {
            Packet request = new Packet();
            request[ "command" ] = "writeregkey";

            if (key != null)
            {
                request[ "key" ] = key;
            }

            if (name != null)
            {
                request[ "name" ] = name;
            }

            if (value != null)
            {
                request[ "value" ] = value;
            }

            if (kind != null)
            {
                request[ "kind" ] = kind;
            }

            return request;
        }

        private void Test_WriteReg_Good( string keyPath, string valueName, object value, string kind )
        {
            // Set up the mock object
            registryOpMock.ExpectAndReturn( "HKLMWrite",
                                            null,
                                            keyPath, valueName, value.ToString(), kind, false );

            // Do the test
            Packet response;
            // The value is always sent as text, and the kind string tells the writer how to store
            // it.
            bool shouldContinue = CommandProcessor.ProcessPacket( WriteRegKeyPacket( keyPath, valueName, value.ToString(), kind ),
                                                                  out response );

            VerifyResponseValid( shouldContinue, response );
            Assert.IsNotNull( GetValue( response, "success" ) );

            // ... and verify all the expectations have been met.
            registryOpMock.Verify();
        }

        private void Test_WriteReg_GoodString( string keyPath, string valueName )
        {
            Test_WriteReg_Good( keyPath, valueName, "c:\\foo", "REG_SZ" );
        }

        private void Test_WriteReg_GoodDword( string keyPath, string valueName )
        {
            // The high bit is set to check that a DWORD above int range is written without error.
            uint value = (uint) 0x84121001;
            Test_WriteReg_Good( keyPath, valueName, value, "REG_DWORD" );
        }

        // This test should pass. The FA key is allowed.
        [Test]
        public void Test_WriteReg_EldeniaKey()
        {
            Test_WriteReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation", "AnyValue" );
        }

        // This test should pass; this is a DWORD key, not a string.
        [Test]
        public void Test_WriteReg_DwordValue()
        {
            Test_WriteReg_GoodDword( "SOFTWARE\\fenlevio software\\solvito activation", "AnyValue" );
        }

        // This test should pass. The FA key is allowed.
        [Test]
        public void Test_WriteReg_EldeniaKeySubkey()
        {
            Test_WriteReg_GoodDword( "SOFTWARE\\fenlevio software\\solvito activation\\SubKey1\\SubKey2", "BuriedValue" );
        }

        // This test should pass with non-ASCII chars in a FT key.
        public void Test_WriteReg_Unicode()
        {
            Test_WriteReg_GoodDword( "SOFTWARE\\fenlevio software\\solvito activation",
                                     "快速棕色狐狸" );
        }

        // This test should pass; the value name looks like XML markup.
        [Test]
        public void Test_WriteReg_XmlLikeData1()
        {
            Test_WriteReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation\\SomeSubkey\\AnotherSubkey", "<foo>" );
        }

        // This test should pass; the value name looks like XML markup.
        [Test]
        public void Test_WriteReg_XmlLikeData2()
        {
            Test_WriteReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation\\SomeSubkey\\AnotherSubkey", "</packet>" );
        }

        // This test should pass. The FA key is allowed with the default value setting.
        [Test]
        public void Test_WriteReg_EldeniaKeyDefaultValue()
        {
            Test_WriteReg_GoodString( "SOFTWARE\\fenlevio software\\solvito activation", "" );
        }

        #endregion

        #region DeleteRegKey Tests

        // Helper function to initialize an request packet for deleting a registry key
        private Packet DeleteRegKeyPacket( string keyPath )
        {
            Packet request = new Packet();
            request[ "command" ] = "deleteregkey";

            if (keyPath != null)
            {
                request[ "key" ] = keyPath;
            }

            return request;
        }

        /// <summary>
        /// Both good and error cases expect HKLMRecursiveDelete with the given path, and only the
        /// good cases check the mock with Verify.
        /// </summary>
        private Packet Test_DeleteReg_DoTest( string keyPath )
        {
            // Set up the mock object
            registryOpMock.ExpectAndReturn( "HKLMRecursiveDelete",
                                            null,
                                            keyPath );

            // Do the test
            Packet response;
            bool shouldContinue = CommandProcessor.ProcessPacket( DeleteRegKeyPacket( keyPath ),
                                                                  out response );
            VerifyResponseValid( shouldContinue, response );
            return response;
        }

        /// <summary>
        /// Deleting is allowed only for subkeys below the product key.
        /// </summary>
        private void Test_DeleteReg_Good( string keyPath )
        {
            Packet response = Test_DeleteReg_DoTest( keyPath );
            Assert.IsNotNull( GetValue( response, "success" ) );

            // ... and verify all the expectations have been met.
            registryOpMock.Verify();
        }

        private void Test_DeleteReg_ErrorResponse( string keyPath,
                                                   string expectedErrorCode )
        {
            Packet response = Test_DeleteReg_DoTest( keyPath );
            string strError = GetValue( response, "error" );
            Assert.AreEqual( expectedErrorCode, strError, "The returned error code was incorrect." );
        }

        [Test]
        public void Test_DeleteReg_GoodPath1()
        {
            Test_DeleteReg_Good( "SOFTWARE\\fenlevio software\\solvito activation\\SomeSubkey" );
        }

        [Test]
        public void Test_DeleteReg_GoodPath2()
        {
            Test_DeleteReg_Good( "SOFTWARE\\fenlevio software\\solvito activation\\SomeSubkey\\AnotherSubKey" );
        }

        [Test]
        public void Test_DeleteReg_CantDeleteFTARoot()
        {
            // The product root itself may not be deleted, though subkeys below it may.
            Test_DeleteReg_ErrorResponse( "SOFTWARE\\fenlevio software\\solvito activation", "error_disallowed_key" );
        }

        [Test]
        public void Test_DeleteReg_EmptyPath()
        {
            // An empty path is treated the same as a missing one.
            Test_DeleteReg_ErrorResponse( "", "error_path_unspecified" );
        }

        [Test]
        public void Test_DeleteReg_NullPath()
        {
            Test_DeleteReg_ErrorResponse( null, "error_path_unspecified" );
        }

        [Test]
        public void Test_DeleteReg_CantDeleteFlexPath()
        {
            Test_DeleteReg_ErrorResponse( "SOFTWARE\\FLEXlm License Manager",
                                          "error_disallowed_key" );
        }

        #endregion

        #region WriteFile Tests
        // Helper function to create an appropriate write file command
        private Packet WriteFilePacket( string path,
                                        string fileName, byte[] data )
        {
            Packet request = new Packet();
            request[ "command" ] = "writefile";

            if (path != null)
            {
                request[ "path" ] = path;
            }

            if (fileName != null)
            {
                request[ "name" ] = fileName;
            }

            if (data != null)
            {
                // The file bytes go in the packet's data attachment, not in a named field.
                request.DataAttachment = data;
            }

            return request;
        }

        // Helper function for small samples of data
        private byte[] SmallData
        {
            get
            {
                // The sample includes a zero byte and other control bytes, so the data must travel
                // as raw bytes and not as text.
                return new byte[] 
                { 0x41, 0x42, 0x43, 0x44, 0x45,
                  0x46, 0x47, 0x48, 0x49, 0x4A,
                  0x00, 0x01, 0x02, 0x03, 0x04,
                  0x05, 0x06, 0x07, 0x08, 0x09 };
            }
        }

        // Helper function for medium samples of data.
        private byte[] MediumData
        {
            get
            {
                // 50K byte array
                byte[] result = new byte[ 50 * 1000 ];
                // Each byte is the low eight bits of its index, so the 50,000 bytes repeat 0 to
                // 255 and a shifted or cut-off copy gives a different array.
                for (int i = 0; i < 50 * 1000; i++)
                {
                    result[ i ] = System.Convert.ToByte( i & 0xFF );
                }

                return result;
            }
        }

        // Write the file successfully...
        private void Test_WriteFile_Good( string path, string fileName, byte[] data )
        {
            // Set up the expectation
            byte[] encoder = data.Clone() as byte[];
            // WriteFile must get the path, the name, the same bytes and a trailing false.
            fileOpMock.ExpectAndReturn( "WriteFile",
                                        WriteStatus.Success,
                                        path, fileName, encoder, false );

            // Do the thing!
            Packet response;
            bool shouldContinue = CommandProcessor.ProcessPacket( WriteFilePacket( path, fileName, data ),
                                                                  out response );

            // ... and then verify the results of the calls ...
            VerifyResponseValid( shouldContinue, response );
            Assert.IsNotNull( GetValue( response, "success" ) );

            // ... and verify all the expectations have been met.
            registryOpMock.Verify();
        }

        // Parameter tests
        private void Test_WriteFile_ParmError( string path, string fileName, byte[] data, string expectedErrorCode )
        {
            // Set up the expectation - will never write because of the error...
            fileOpMock.ExpectNoCall( "WriteFile" );

            // Do the thing!
            Packet response;
            bool shouldContinue = CommandProcessor.ProcessPacket( WriteFilePacket( path, fileName, data ),
                                                                  out response );
            // ... and then verify the results of the calls ...
            VerifyResponseValid( shouldContinue, response );
            string strError = GetValue( response, "error" );
            Assert.AreEqual( expectedErrorCode, strError, "The returned error code was incorrect." );

            // ... and verify all the expectations have been met.
            registryOpMock.Verify();
        }

        // Io Tests
        private void Test_WriteFile_IoError( string path,
                                             string fileName,
                                             byte[] data,
                                             string expectedErrorCode,
                                             WriteStatus mockStatusReturn )
        {
            // Set up the expectation - attempt a write that will err
            byte[] writtenData = null;
            if (data != null)
            {
                writtenData = data.Clone() as byte[];
            }

            // The mock returns a non-success WriteStatus, which the processor has to turn into an
            // error code.
            fileOpMock.ExpectAndReturn( "WriteFile", mockStatusReturn,
                                        path, fileName, writtenData, false );

            // Do the thing!
            Packet response;
            bool shouldContinue = CommandProcessor.ProcessPacket( WriteFilePacket( path, fileName, data ),
                                                                  out response );

            // ... and then verify the results of the calls ...
            VerifyResponseValid( shouldContinue, response );
            string strError = GetValue( response, "error" );
            Assert.AreEqual( expectedErrorCode, strError, "The returned error code was incorrect." );

            // ... and verify all the expectations have been met.
            registryOpMock.Verify();
        }

        [Test]
        public void Test_WriteFile_SmallData()
        {
            Test_WriteFile_Good( @"c:\foo", "license.lic", SmallData );
        }

        [Test]
        public void Test_WriteFile_MediumData()
        {
            Test_WriteFile_Good( @"c:\foo", "options.opt", MediumData );
        }

        [Test]
        public void Test_WriteFile_BadExtension()
        {
            // Only license and options files may be written, and any other extension is rejected
            // before WriteFile is called.
            Test_WriteFile_ParmError( @"c:\foo", "virus.exe", SmallData, "error_disallowed_file" );
        }

        [Test]
        public void Test_WriteFile_MissingPath()
        {
            Test_WriteFile_ParmError( null, "license.lic", SmallData, "error_path_unspecified" );
        }

        [Test]
        public void Test_WriteFile_MissingFileName()
        {
            Test_WriteFile_ParmError( @"c:\foo", null, SmallData, "error_name_unspecified" );
        }

        [Test]
        public void Test_WriteFile_MissingData()
        {
            Test_WriteFile_ParmError( @"c:\foo", "license.lic", null, "error_data_unspecified" );
        }
        #endregion

        [Test]
        public void Test_BadCommand()
        {
            Packet response;

            Packet request = new Packet();
            request[ "command" ] = "badcommand";

            bool shouldContinue = CommandProcessor.ProcessPacket( request, out response );
            // An unknown command is an error in the reply and must not stop the service.
            Assert.IsTrue( shouldContinue, "CommandProcessor.ProcessPacket should've returned true on an invalid command." );
            Assert.IsNotNull( response, "CommandProcessor.ProcessPacket returned a response of null for an invalid command." );

            string error = GetValue( response, "error" );
            Assert.AreEqual( "error_unknown_command", error, "Unknown command should have returned \"error_unknown_command\"" );
        }
    }
}
