#if DEBUG

using System;
using System.Text;
using NUnit.Framework;
using TorvaZa.SolviTo.FTActivationBoost; 

namespace TorvaZa.SolviTo.FTActivationBoost.UnitTests {
    /// <summary>
    /// Tests setting and reading packet values, serializing and deserializing packets,
    /// and the exceptional cases of the Packet constructor.
    /// </summary>
   [TestFixture]
    public class TestPacket {
        private Packet packet;
        [SetUp]
        public void PerTestSetup() {
            packet = new Packet();
        }

        [Test]
        public void Test_AddNormalText() {
            packet["color"] = "red";
            packet["shape"] = "circle";
            Assert.IsNotNull(packet["color"]);
            Assert.IsNotNull(packet["shape"]);
            Assert.AreEqual(packet["color"], "red");
            Assert.AreEqual (packet["shape"], "circle");
        }

        [Test]
        public void Test_MissingKeys () {
            Assert.IsNull (packet["notthere"]);
        }

        [Test]
        public void Test_ChangedValue() {
            Assert.IsNull (packet["name"]);
            packet["name"] = "ICOM";
            Assert.AreEqual(packet["name"], "ICOM");

            packet["name"] = "Fenlevio Software";
            Assert.AreEqual(packet["name"], "Fenlevio Software");
        }

        [Test]
        public void Test_EvilXmlValues() {
            packet["evil"] = "</packet>";
            Assert.AreEqual(packet["evil"], "</packet>");
        }

        [Test]
        public void Test_Unicode() {
            packet["chinese"] = "快速棕色狐狸";
            Assert.AreEqual(packet["chinese"], "快速棕色狐狸");
        }

        [Test]
        public void Test_InitializingConstructor() {
            Packet packet1 = new Packet();
            packet1["dog"] = "Australian Shepherd";

            Packet packet2 = new Packet(packet1.GetBytes());
            Assert.IsNotNull(packet2);
            Assert.AreEqual(packet2["dog"], "Australian Shepherd");
        }
        
        [Test]
        public void Test_InitializingConstructorWithWideChars () {
           Packet packet1 = new Packet();
           packet1["chinese"] = "快速棕色狐狸";

           Packet packet2 = new Packet(packet1.GetBytes());
           Assert.IsNotNull(packet2);
           Assert.AreEqual(packet2["chinese"], "快速棕色狐狸");
        }

        [Test]
        [ExpectedException(typeof(NullReferenceException))]
        public void Test_InitializingConstructorWithNull () {
            this.packet = new Packet(null);
        }

        [Test]
        [ExpectedException(typeof(ArgumentException))]
        public void Test_InitializingConstructorWithGarbage () {
            this.packet = new Packet(Encoding.Unicode.GetBytes("There ain't no such thing as a free lunch."));
        }
    }
}
#endif
