// Namespaces cBusi.cs imports without using anything from them; they hold no types here.
namespace PlusAdmin { }
namespace SharedCsDLL { }
