/*
 * Each test sends a LoadDtmRequest through a formatter whose send handler records every outgoing
 * message as a byte array. It then checks the package ids in those arrays, or feeds the arrays
 * into a second formatter and compares the message that formatter rebuilds. The size of the
 * envelope is set through the length of the request's root path, so multiples of MaxDataLength
 * force it across several packages.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters;
using Fdt.Deployment;
using Fdt.Dtm;
using Xunit;

namespace ClrExtension.Tests
{
    /// <summary>
    /// The formats the transport of the host process sends its messages in: an envelope is split
    /// into packages of at most 8188 data bytes, each led by a 4-byte big-endian package id.
    /// </summary>
    public class EnvelopeFormatterTests
    {
        /// <summary>
        /// With the 4-byte id in front, a full package is 8188 + 4 = 8192 bytes.
        /// </summary>
        private const int MaxDataLength = 8188;

        /// <summary>
        /// The root path of 'r' characters sets the envelope's size. The other fields are checked
        /// after a round trip.
        /// </summary>
        private static LoadDtmRequest Request(int rootPathLength)
        {
            return new LoadDtmRequest
            {
                UiCulture = "de-DE",
                DtmRootPath = new string('r', rootPathLength),
                DtmRef = new DynamicClassReference(new AssemblyInfo { Name = "SimDtmFdt2" }, "SimDtmFdt2.SimDtm")
            };
        }

        private static List<byte[]> Send(Func<SendMessageHandler, EnvelopeFormatter> createSender, TransporterMessage message)
        {
            var messages = new List<byte[]>();
            // Copies only count bytes from offset, so each list entry is exactly one outgoing
            // message.
            using (var sender = createSender((buffer, offset, count) => messages.Add(buffer.Skip(offset).Take(count).ToArray())))
            {
                sender.SendEnvelope(TransporterEnvelope.Package(message));
            }
            return messages;
        }

        private static int PackageId(byte[] message)
        {
            // Big-endian: bytes 00 00 01 02 give 258. The top byte lands in the int's sign bit, so
            // FF FF FF FE gives -2, which is how a final package id reads as negative.
            return (message[0] << 24) | (message[1] << 16) | (message[2] << 8) | message[3];
        }

        private static void Receive(EnvelopeFormatter receiver, IEnumerable<byte[]> messages)
        {
            foreach (var message in messages)
            {
                // Each recorded message is handed over whole, with its full length as the count.
                receiver.OnReceivedMessage(message, message.Length);
            }
        }

        [Fact]
        public void Small_envelope_goes_in_package_0_and_a_large_one_in_numbered_packages_ending_negative()
        {
            // A 10-character root path fits in a single package, whose id must be 0.
            var small = Send(send => new PackageEnvelopeFormatter(send, envelope => { }), Request(10));
            Assert.Equal(0, PackageId(small.Single()));

            // A root path of 3 × 8188 characters must need more than three packages. All but the
            // last share one positive id and are full size (4 + 8188). The last carries the
            // negated id to mark the end.
            var large = Send(send => new PackageEnvelopeFormatter(send, envelope => { }), Request(3 * MaxDataLength));
            Assert.True(large.Count > 3);
            var id = PackageId(large[0]);
            Assert.True(id > 0);
            Assert.All(large.Take(large.Count - 1), package => Assert.Equal(id, PackageId(package)));
            Assert.All(large.Take(large.Count - 1), package => Assert.Equal(4 + MaxDataLength, package.Length));
            Assert.Equal(-id, PackageId(large.Last()));
        }

        [Fact]
        public void Packages_of_two_large_envelopes_are_joined_again_when_they_arrive_interleaved()
        {
            var first = Send(send => new PackageEnvelopeFormatter(send, envelope => { }), Request(2 * MaxDataLength));
            var second = Send(send => new PackageEnvelopeFormatter(send, envelope => { }), Request(3 * MaxDataLength));
            var interleaved = new List<byte[]>();
            // Alternates the two envelopes' packages, starting with the second. Once the shorter
            // list runs out, Skip(i).Take(1) adds nothing instead of failing.
            for (int i = 0; i < Math.Max(first.Count, second.Count); i++)
            {
                interleaved.AddRange(second.Skip(i).Take(1));
                interleaved.AddRange(first.Skip(i).Take(1));
            }

            var received = new List<TransporterMessage>();
            // The receiver never sends. Its callback unpacks each envelope as soon as all of its
            // packages have arrived.
            using (var receiver = new PackageEnvelopeFormatter((buffer, offset, count) => { }, envelope => received.Add(envelope.Unpackage())))
            {
                Receive(receiver, interleaved);
            }

            // The order in which the two envelopes complete is not fixed, so the root path lengths
            // are compared sorted.
            Assert.Equal(
                new[] { 2 * MaxDataLength, 3 * MaxDataLength }.OrderBy(length => length),
                received.Cast<LoadDtmRequest>().Select(request => request.DtmRootPath.Length).OrderBy(length => length));
            Assert.All(received.Cast<LoadDtmRequest>(), request => Assert.Equal("SimDtmFdt2.SimDtm", request.DtmRef.ClassName));
        }

        [Fact]
        public void Stream_formatter_streams_a_large_envelope_through_its_package_streams()
        {
            var messages = Send(send => new StreamEnvelopeFormatter(send, envelope => { }), Request(5 * MaxDataLength));
            Assert.True(messages.Count > 5);

            // The envelope is awaited with a 5-second timeout and is not expected to be there as
            // soon as Receive returns.
            var received = new BlockingCollection<TransporterMessage>();
            using (var receiver = new StreamEnvelopeFormatter((buffer, offset, count) => { }, envelope => received.Add(envelope.Unpackage())))
            {
                Receive(receiver, messages);
                TransporterMessage message;
                Assert.True(received.TryTake(out message, 5000));
                var request = (LoadDtmRequest)message;
                Assert.Equal(new string('r', 5 * MaxDataLength), request.DtmRootPath);
                Assert.Equal("de-DE", request.UiCulture);
            }
        }

        /// <summary>
        /// OnDeserialization sets the static Built flag, so the test can tell whether the receiver
        /// ever finished deserializing this object.
        /// </summary>
        [Serializable]
        private sealed class NotAnEnvelope : IDeserializationCallback
        {
            public static bool Built;

            public void OnDeserialization(object sender)
            {
                Built = true;
            }
        }

        [Fact]
        public void A_received_package_builds_nothing_but_an_envelope()
        {
            byte[] message;
            using (var stream = new MemoryStream())
            {
                // Four zero bytes make package id 0, a single whole-envelope package, followed by
                // a serialized object graph that is not an envelope.
                stream.Write(new byte[4], 0, 4);
                new BinaryFormatter().Serialize(stream, new NotAnEnvelope());
                message = stream.ToArray();
            }

            using (var receiver = new PackageEnvelopeFormatter((buffer, offset, count) => { }, envelope => { }))
            {
                // The receiver must reject the package with SerializationException.
                Assert.Throws<SerializationException>(() => receiver.OnReceivedMessage(message, message.Length));
            }
            // Built staying false shows the object was rejected before its deserialization
            // callback could run.
            Assert.False(NotAnEnvelope.Built);
        }
    }
}
