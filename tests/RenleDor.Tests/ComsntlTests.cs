/*
 * Exercises the licensing wrapper's attribute, context and identity objects, the runtime's global
 * configure and cleanup, and the UTF-8 string marshaller. Creating objects and setting attributes
 * works without any licence manager, while every call that needs one fails in the same way: with
 * status code 210003 and an XML-bearing message. Disposal is checked to be repeatable and to zero
 * the native handles.
 */
using System;
using System.Runtime.InteropServices;
using com.sntl.licensing;
using com.sntl.utility;
using Xunit;
using Attribute = com.sntl.licensing.Attribute;

namespace RenleDor.Tests
{
    /// <summary>The licensing wrapper over the runtime stand-in, which refuses every licence.</summary>
    public class ComsntlTests
    {
        [Fact]
        public void AttributesAndContextsAreMadeLocally()
        {
            using (var attribute = new Attribute())
            {
                attribute.set("contact_server", "localhost");
                // A null key is reported as a LicensingException, not as an argument error.
                Assert.Throws<LicensingException>(() => attribute.set(null, "x"));
                using (var withAttribute = new ApplicationContext(attribute))
                using (var plain = new ApplicationContext())
                {
                    // Both constructors must yield a live native handle, with or without an
                    // attribute.
                    Assert.NotEqual(IntPtr.Zero, withAttribute.getNativePointerReference());
                    Assert.NotEqual(IntPtr.Zero, plain.getNativePointerReference());
                }
            }
        }

        [Fact]
        public void EveryLicenceCallIsRefusedWithTheFallbackMessage()
        {
            using (var context = new ApplicationContext(7))
            {
                var calls = new Action[]
                {
                    () => context.transfer("feature"),
                    () => context.install("<licenses/>"),
                    () => context.uninstall("<licenseIds/>"),
                    () => context.getInfo("<sentinelScope/>", "<sentinelQuery/>"),
                    () => ApplicationContext.registerCallback(context, "licenseExpired", (string input, IntPtr output, ref uint size) => 0),
                    () => ApplicationContext.registerCallback(null, "licenseExpired", (string input, IntPtr output, ref uint size) => 0),
                };
                foreach (var call in calls)
                {
                    var ex = Assert.Throws<LicensingException>(call);
                    // The runtime's own refusal: no licence manager answered.
                    Assert.Equal(210003, ex.getStatusCode());
                    // The message carries the status code twice: in a statusCode element and in
                    // the "Failure (code) observed" text.
                    Assert.Contains("<statusCode>" + ex.getStatusCode() + "</statusCode>", ex.getMessage());
                    Assert.Contains("Failure (" + ex.getStatusCode() + ") observed", ex.getMessage());
                }
            }
        }

        [Fact]
        public void IdentitySerializesAndTheRuntimeConfiguresAndCleansUp()
        {
            using (var attribute = new Attribute())
            using (var context = new ApplicationContext(42))
            {
                attribute.set("machine", "bench");
                using (var identity = new Identity(context, attribute))
                {
                    // The vendor id given to the context appears as an attribute of the XML, and
                    // each attribute entry as an element named by its key.
                    string xml = identity.serialize();
                    Assert.Contains("vendorId=\"42\"", xml);
                    Assert.Contains("<machine>bench</machine>", xml);
                }
                // configure accepts null, and cleanup follows it; the test passes as long as none
                // of them throws.
                LicensingAPI.configure(attribute);
                LicensingAPI.configure(null);
                LicensingAPI.cleanup();
            }
        }

        [Fact]
        public void DisposeReleasesEachHandleOnce()
        {
            var attribute = new Attribute();
            var context = new ApplicationContext(attribute);
            var identity = new Identity(context, attribute);
            // Owners are disposed dependents first, identity before its context and attribute, and
            // disposing each one twice must not throw.
            foreach (IDisposable owner in new IDisposable[] { identity, context, attribute })
            {
                owner.Dispose();
                owner.Dispose();
            }
            Assert.Equal(IntPtr.Zero, context.getNativePointerReference());
            Assert.Equal(IntPtr.Zero, attribute.getNativePointerReference());
        }

        [Fact]
        public void Utf8MarshalRoundTripsNullEmptyAndNonAscii()
        {
            foreach (var text in new[] { null, "", "Müller – 構造" })
            {
                IntPtr buffer = CustomUTF8Marshal.stringToByteBuffer(text);
                Assert.Equal(text == null, buffer == IntPtr.Zero);
                Assert.Equal(text, CustomUTF8Marshal.byteBufferToString(buffer));
                // The buffer is allocated with global memory, so it is freed the same way;
                // FreeHGlobal does nothing for the zero pointer that null yields.
                Marshal.FreeHGlobal(buffer);
            }
        }
    }
}
