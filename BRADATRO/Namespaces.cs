// Namespaces cInvoice.cs imports without using anything from them; they hold no types here.
namespace PlusDomain.Context { }
namespace PlusDomain.PublicDomain { }
