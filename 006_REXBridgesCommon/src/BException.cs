/*
 * Builds and throws the exceptions used across the bridge code, filling message templates from the
 * Strings.BException resources with the caller's values. Several helpers come in pairs: one takes
 * an ArgumentName enum value, converts it to text through ArgumentNames.Convert, and forwards to a
 * string overload that does the formatting. Every helper ends in the single Throw method, so each
 * raised exception's stack trace starts there rather than in the calling code. The class keeps no
 * state, and its constructor is protected, so it is used only through its static members.
 */
using Strings = REX.Bridges.Common.Resources.Strings;
using System;
using System.Linq;
using System.Text;
using Autodesk.REX.Common;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Resources;

namespace REX.Bridges.Common
{
    public abstract class BException
    {
        protected BException()
        {
        }

        static BException()
        {
        }

        /// <summary>
        /// Argument identifiers that callers pass instead of text. ArgumentNames.Convert has no
        /// case for None, EditingControlDataGridView, Index, Count or Xyz, so these fall back to
        /// the member's own name. For example, Index gives "Index", not the constant "index".
        /// </summary>
        public enum ArgumentName
        {
            None,
            Extension,
            ExtensionChildObject,
            ExtensionControl,
            ExtensionParentObject,
            ControlParentForm,
            EditingControlDataGridView,
            Element,
            Message,
            Messages,
            Index,
            Count,
            Abutment,
            Barrier,
            Deck,
            Pier,
            Roadway,
            Abutments,
            Barriers,
            Decks,
            Piers,
            Roadways,
            Type,
            Bridge,
            SenderControl,
            Form,
            ExtensionForm,
            Control,
            FamilyInstance,
            FamilyDocument,
            FamilyType,
            Family,
            Host,
            Item,
            BridgeClassType,
            Xyz
        }

        /// <summary>
        /// Holds the text forms of argument names. These strings become ParamName values or parts
        /// of exception messages. They are const, so their values are compiled into every caller
        /// that uses them, and changing one needs those callers rebuilt.
        /// </summary>
        public abstract class ArgumentNames
        {
            protected ArgumentNames()
            {
            }

            static ArgumentNames()
            {
            }

            public const string Extension = "extension";
            public const string ExtensionChildObject = "extensionChildObject";
            public const string ExtensionControl = "extensionControl";
            public const string ExtensionParentObject = "extensionParentObject";
            /// <summary>
            /// Unlike the other constants, this value is a phrase with spaces rather than a
            /// camel-case identifier.
            /// </summary>
            public const string ControlParentForm = "control parent form";
            public const string Element = "element";
            public const string Message = "message";
            public const string Messages = "messages";
            public const string Count = "count";
            /// <summary>
            /// Convert has no case for Index or Count, so these two constants are reached only by
            /// name and never through the enum.
            /// </summary>
            public const string Index = "index";

            public const string Abutment = "abutment";
            public const string Barrier = "barrier";
            public const string Deck = "deck";
            public const string Pier = "pier";
            public const string Roadway = "roadway";
            public const string Abutments = "abutments";
            public const string Barriers = "barriers";
            public const string Decks = "decks";
            public const string Piers = "piers";
            public const string Roadways = "roadways";
            public const string Type = "type";
            public const string Bridge = "bridge";

            public const string SenderControl = "senderControl";
            public const string Form = "form";
            public const string ExtensionForm = "extensionForm";
            public const string Control = "control";

            public const string FamilyInstance = "familyInstance";
            public const string FamilyDocument = "familyDocument";
            public const string FamilyType = "familyType";
            public const string Family = "family";
            public const string Host = "host";

            public const string Item = "item";

            public const string BridgeClassType = "bridgeClassType";

            /// <summary>
            /// Maps an enum value to its constant through an explicit switch. Any value without a
            /// case returns the enum's ToString, so the result is never null. For example,
            /// Abutments gives "abutments" and ControlParentForm gives "control parent form".
            /// </summary>
            public static string Convert(ArgumentName argumentName)
            {
                ArgumentName aName = argumentName;

                switch (aName)
                {
                    case (ArgumentName.Extension):
                        return Extension;
                    case (ArgumentName.ExtensionChildObject):
                        return ExtensionChildObject;
                    case (ArgumentName.ExtensionControl):
                        return ExtensionControl;
                    case (ArgumentName.ExtensionParentObject):
                        return ExtensionParentObject;
                    case (ArgumentName.ControlParentForm):
                        return ControlParentForm;
                    case (ArgumentName.Element):
                        return Element;
                    case (ArgumentName.Message):
                        return Message;
                    case (ArgumentName.Messages):
                        return Messages;

                    case (ArgumentName.Abutment):
                        return Abutment;
                    case (ArgumentName.Barrier):
                        return Barrier;
                    case (ArgumentName.Deck):
                        return Deck;
                    case (ArgumentName.Pier):
                        return Pier;
                    case (ArgumentName.Roadway):
                        return Roadway;
                    case (ArgumentName.Abutments):
                        return Abutments;
                    case (ArgumentName.Barriers):
                        return Barriers;
                    case (ArgumentName.Decks):
                        return Decks;
                    case (ArgumentName.Piers):
                        return Piers;
                    case (ArgumentName.Roadways):
                        return Roadways;
                    case (ArgumentName.Type):
                        return Type;
                    case (ArgumentName.Bridge):
                        return Bridge;

                    case ArgumentName.SenderControl:
                        return SenderControl;
                    case (ArgumentName.Form):
                        return Form;
                    case (ArgumentName.ExtensionForm):
                        return ExtensionForm;
                    case (ArgumentName.Control):
                        return Control;
                    case (ArgumentName.FamilyInstance):
                        return FamilyInstance;
                    case (ArgumentName.FamilyDocument):
                        return FamilyDocument;
                    case (ArgumentName.FamilyType):
                        return FamilyType;
                    case (ArgumentName.Family):
                        return Family;
                    case (ArgumentName.Host):
                        return Host;

                    case (ArgumentName.Item):
                        return Item;

                    case (ArgumentName.BridgeClassType):
                        return BridgeClassType;
                }
                // Reached for None, Index, Count, EditingControlDataGridView and Xyz, and for any
                // undefined cast value. For example, (ArgumentName)99 yields "99".
                return argumentName.ToString();
            }
        }

        /// <summary>
        /// Throws the specified Exception
        /// </summary>
        /// <param name="exception"> An exception which will be thrown </param>
        public static void Throw(Exception exception)
        {
            // The throw here sets the exception's stack trace at this method. Because the method
            // returns void, the compiler does not know that a call never returns, so callers still
            // need their own return or throw on paths that must end. A null argument makes this
            // statement raise NullReferenceException instead.
            throw exception;
        }

        /// <summary>
        /// Throws an ArgumentNullException exception
        /// </summary>
        /// <param name="argumentName">
        /// The name of the argument which is null
        /// </param>
        public static void ThrowArgumentNullException(ArgumentName argumentName)
        {
            // Converts the enum first, so for example Deck reports the parameter name "deck".
            ThrowArgumentNullException(ArgumentNames.Convert(argumentName));
        }

        /// <summary>
        /// Throws an ArgumentNullException exception
        /// </summary>
        /// <param name="argumentName">
        /// The name of the argument which is null
        /// </param>
        public static void ThrowArgumentNullException(
            string argumentName)
        {
            // The text becomes the ParamName of the ArgumentNullException, and the message is the
            // framework's default.
            Throw(new ArgumentNullException(argumentName));
        }

        /// <summary>
        /// Throws an IndexOutOfRanceException exception
        /// </summary>
        /// <typeparam name="T">
        /// A value type
        /// </typeparam>
        /// <param name="argumentName"> The name of a value argument </param>
        /// <param name="value"> A value </param>
        /// <param name="minValue"> A minimum value </param>
        /// <param name="maxValue"> A maximum value </param>
        public static void ThrowIndexOutOfRanceException<T>(
            ArgumentName argumentName, T value, T minValue, T maxValue)
        {
            // Forwards after converting the name. The value and both bounds reach string.Format as
            // objects, so they are boxed and printed by their ToString.
            ThrowIndexOutOfRanceException(ArgumentNames.Convert(argumentName), value, minValue, maxValue);
        }

        /// <summary>
        /// Throws an IndexOutOfRanceException exception
        /// </summary>
        /// <typeparam name="T">
        /// A value type
        /// </typeparam>
        /// <param name="argumentName"> The name of a value argument </param>
        /// <param name="value"> A value </param>
        /// <param name="minValue"> A minimum value </param>
        /// <param name="maxValue"> A maximum value </param>
        public static void ThrowIndexOutOfRanceException<T>(
            string argumentName, T value, T minValue, T maxValue)
        {
            // Fills the template in the order name, value, minValue, maxValue. The method throws
            // unconditionally and compares nothing, so deciding that the value is out of range is
            // the caller's job.
            Throw(
                new IndexOutOfRangeException(
                    string.Format(
                        Strings.BException.IndexOutOfRanceException_ArgumentName_Value_MinValue_MaxValue,
                        argumentName, value, minValue, maxValue)));
        }

        /// <summary>
        /// Throws an InvalidOperationException exception
        /// </summary>
        /// <param name="elementType"> An object type </param>
        /// <param name="context"> A context </param>
        public static void ThrowInvalidContextException(Type elementType, REXInterfaceType context)
        {
            // Formats the element type and the REXInterfaceType context into an
            // InvalidOperationException, in that order.
            Throw(
                new InvalidOperationException(
                    string.Format(
                        Strings.BException.InvalidContextException_Type_Context,
                        elementType, context)));
        }

        /// <summary>
        /// Throws an InvalidCastException exception
        /// </summary>
        public static void ThrowInvalidCastException(ArgumentName argumentName, Type argumentType, Type castType)
        {
            ThrowInvalidCastException(ArgumentNames.Convert(argumentName), argumentType, castType);
        }

        /// <summary>
        /// Throws an InvalidCastException exception
        /// </summary>
        public static void ThrowInvalidCastException(string argumentName, Type argumentType, Type castType)
        {
            // Uses only the Name of each Type, without its namespace; typeof(BElement), for
            // example, shows as "BElement". A null type makes this line throw
            // NullReferenceException before the intended exception is built.
            Throw(
                new InvalidCastException(
                    string.Format(
                        Strings.BException.InvalidCastException_ArgumentName_Type,
                        argumentName, argumentType.Name, castType.Name)));
        }

        /// <summary>
        /// Throws an Exception exception
        /// </summary>
        public static void ThrowExceptionControlHasNoParentForm(string controlName, Type controlType)
        {
            // Raises a plain Exception. The Type argument is formatted by its ToString, so the
            // full type name appears next to the control name.
            Throw(
                new Exception(
                    string.Format(
                        Strings.BException.Exception_ControlHasNoParentForm, controlName, controlType)));
        }

        /// <summary>
        /// Throws an Exception exception
        /// </summary>
        public static void ThrowExceptionExtensionChildObjectHasNoParentObject(Type extensionChildObjectType)
        {
            // Raises a plain Exception that names only the type of the child object lacking a
            // parent.
            Throw(
                new Exception(
                    string.Format(
                        Strings.BException.Exception_ExceptionChildObjectHasNoParentObject,
                        extensionChildObjectType)));
        }

        /// <summary>
        /// Throws a NotSupportedException exception
        /// </summary>
        public static void ThrowNotSupportedExceptionPropertyIsNotAssignable(
            string propertyName, Type propertyOwnerType)
        {
            // The property name and owner type fill the template in that order.
            Throw(
                new NotSupportedException(
                    string.Format(
                        Strings.BException.NotSupportedException_PropertyIsNotAssignable,
                        propertyName, propertyOwnerType)));
        }

        /// <summary>
        /// Throws an ArgumentException exception
        /// </summary>
        /// <typeparam name="T">
        /// The type of a value
        /// </typeparam>
        /// <param name="argumentName"> The name of a value argument </param>
        /// <param name="value"> A value </param>
        /// <param name="collectionArgumentName"> The name of the collection argument </param>
        /// <param name="collectionOwnerType"> An owner type of the collection </param>
        public static void ThrowArgumentExceptionElementAlreadyExistsInTheCollection<T>(
            ArgumentName argumentName, T value, string collectionArgumentName, Type collectionOwnerType)
        {
            // Converts the enum name and forwards every other argument unchanged.
            ThrowArgumentExceptionElementAlreadyExistsInTheCollection(ArgumentNames.Convert(argumentName), value,
                                                                      collectionArgumentName, collectionOwnerType);
        }

        /// <summary>
        /// Throws an ArgumentException exception
        /// </summary>
        /// <typeparam name="T">
        /// The type of a value
        /// </typeparam>
        /// <param name="argumentName"> The name of a value argument </param>
        /// <param name="value"> A value </param>
        /// <param name="collectionArgumentName"> The name of the collection argument </param>
        /// <param name="collectionOwnerType"> An owner type of the collection </param>
        public static void ThrowArgumentExceptionElementAlreadyExistsInTheCollection<T>(
            string argumentName, T value, string collectionArgumentName, Type collectionOwnerType)
        {
            // The owner type is passed whole, so its full name appears in the message. The value
            // is formatted through ToString, and a null value formats as empty text.
            Throw(
                new ArgumentException(
                    string.Format(
                        Strings.BException.ArgumentException_ElementAlreadyExistsInTheCollection,
                        argumentName, value, collectionArgumentName, collectionOwnerType)));
        }

        /// <summary>
        /// Throws an ArgumentException exception
        /// </summary>
        /// <typeparam name="T">
        /// The type of a value
        /// </typeparam>
        /// <param name="argumentName"> The name of a value argument </param>
        /// <param name="value"> A value </param>
        /// <param name="collectionArgumentName"> The name of the collection argument </param>
        /// <param name="collectionOwnerType"> An owner type of the collection </param>
        public static void ThrowArgumentExceptionElementDoesntExistInTheCollection<T>(
            ArgumentName argumentName, T value, string collectionArgumentName, Type collectionOwnerType)
        {
            ThrowArgumentExceptionElementDoesntExistInTheCollection<T>(ArgumentNames.Convert(argumentName), value,
                                                                       collectionArgumentName, collectionOwnerType);
        }

        /// <summary>
        /// Throws an ArgumentException exception
        /// </summary>
        /// <typeparam name="T">
        /// The type of a value
        /// </typeparam>
        /// <param name="argumentName"> The name of a value argument </param>
        /// <param name="value"> A value </param>
        /// <param name="collectionArgumentName"> The name of the collection argument </param>
        /// <param name="collectionOwnerType"> An owner type of the collection </param>
        public static void ThrowArgumentExceptionElementDoesntExistInTheCollection<T>(
            string argumentName, T value, string collectionArgumentName, Type collectionOwnerType)
        {
            // Mirrors the previous helper for the opposite case, with the same argument order and
            // the same ArgumentException type.
            Throw(
                new ArgumentException(
                    string.Format(
                        Strings.BException.ArgumentException_ElementDoesntExistInTheCollection,
                        argumentName, value, collectionArgumentName, collectionOwnerType)));
        }

        /// <summary>
        /// Throws an Exception exception
        /// </summary>
        public static void ThrowExceptionStreamingContextIsNotDictionarised()
        {
            // Uses the resource text as is, with no formatting arguments.
            Throw(new Exception(Strings.BException.Exception_StreamingContextIsNotDictionarised));
        }

        /// <summary>
        /// The one-argument overload picks the _Name template, and the next overload picks the
        /// _Name_Type template that also shows the expected type.
        /// </summary>
        public static void ThrowArgumentExceptionStreamingContextDoesNotContainEntry(
            string argumentName
            )
        {
            Throw(
                    new ArgumentException(
                        string.Format(
                            Strings.BException.ArgumentException_StreamingContextDoesNotContaintEntry_Name,
                            argumentName)));
        }

        public static void ThrowArgumentExceptionStreamingContextDoesNotContainEntry(
            string argumentName, Type argumentType
            )
        {
            Throw(
                    new ArgumentException(
                        string.Format(
                            Strings.BException.ArgumentException_StreamingContextDoesNotContaintEntry_Name_Type,
                            argumentName, argumentType)));
        }

        /// <summary>
        /// Same pairing as the streaming-context helpers above, but for serialization-info
        /// templates.
        /// </summary>
        public static void ThrowArgumentExceptionSerializationInfoDoesNotContainEntry(
            string argumentName)
        {
            Throw(
                    new ArgumentException(
                        string.Format(
                            Strings.BException.ArgumentException_SerializationInfoDoesNotContaintEntry_Name,
                            argumentName)));
        }

        public static void ThrowArgumentExceptionSerializationInfoDoesNotContainEntry(
            string argumentName, Type argumentType)
        {
            Throw(
                    new ArgumentException(
                        string.Format(
                            Strings.BException.ArgumentException_SerializationInfoDoesNotContaintEntry_Name_Type,
                            argumentName, argumentType)));
        }

        public static void ThrowArgumentExceptionValueNotSupported(object argumentValue, Type argumentType)
        {
            // Substitutes "[Null]" for a null value so the message never shows a blank. A null
            // argumentType still formats as empty text.
            string strargumentValue = argumentValue == null ? "[Null]" : argumentValue.ToString();

            Throw(
                    new ArgumentException(
                        string.Format(
                            Strings.BException.ArgumentException_ValueNotSupported_Value_Type,
                            strargumentValue, argumentType)));
        }

        public static void ThrowNotSupportedException(string methodName, string functionalityName, Type callingType)
        {
            // callingType must not be null, since its Name is read before the exception is built.
            // The template receives functionalityName, methodName and then the type name, which is
            // not the parameter order.
            var strcallingType = callingType.Name;

            Throw(
                    new NotSupportedException(
                        string.Format(
                            Strings.BException.ArgumentException_NotSupportedException,
                            functionalityName, methodName, strcallingType)));
        }

        /// <summary>
        /// Takes no values and uses the resource text directly.
        /// </summary>
        public static void ThrowNotSupportedReadOnlyDictionaryException()
        {
            Throw(
                    new NotSupportedException(
                        Strings.BException.NotSupportedException_BReadOnlyDictionary));
        }

        public static void ThrowInvalidOperationExceptionDueTheValuesOfProperties(params string[] argumentNames)
        {
            // Joins several names with ", ", so ("Width", "Height") gives "Width, Height"; a
            // single name is used as is. An empty array fails at argumentNames[0] with
            // IndexOutOfRangeException instead of the intended exception.
            var args = argumentNames.Length>1? string.Join(", ", argumentNames):argumentNames[0];

            Throw(
                    new InvalidOperationException(
                        string.Format(
                            Strings.BException.InvalidOperationException_DueTheValuesOfProperties_ArgumentNames,
                            args)));
        }

        public static void ThrowInvalidOperationExceptionSecondAttemptToSetParameterValueInOneTransaction(string elementName, string parameterBridgeName, string transactionLog)
        {
            // The parameter name comes before the element name in the template, and
            // Environment.NewLine separates the message from the transaction log text.
            Throw(
                    new InvalidOperationException(
                        string.Format(
                            Strings.BException.InvalidOperationException_SecondAttemptToSetParameterValueInOneTransaction,
                            parameterBridgeName, elementName, Environment.NewLine, transactionLog)));
        }

        public static void ThrowArgumentExceptionSlopeTypeCantBeTwoSlopes(string slopeSub, string slopeTypeTwoSlopes)
        {
            // Both slope strings are passed through unchanged as the two template values.
            Throw(
                    new ArgumentException(
                        string.Format(Strings.BException.ArgumentException_SlopeTypeCantBeTwoSlopes, slopeSub,
                                      slopeTypeTwoSlopes)));
        }

        public static void ThrowNotImplementedMethod_LinearUnitsAreNotInMeaters(string methodName)
        {
            // Raises a plain Exception, not NotImplementedException, naming only the method.
            Throw(
                new Exception(
                    string.Format(
                        Strings.BException.NotImplementedMethod_LinearUnitsAreNotInMeaters, methodName)));
        }

        public static void ThrowDivideByZeroException(ArgumentName argumentName)
        {
            // The enum value is passed without Convert, so the message shows the member name, e.g.
            // "Count" rather than "count". The thrown type is a plain Exception.
            Throw(
                new Exception(
                    string.Format(
                        Strings.BException.DivideByZeroException, argumentName)));
        }
    }
}
