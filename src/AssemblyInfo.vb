<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("TALMEBEXFoodRules.Tests")>
