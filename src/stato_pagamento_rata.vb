''' <summary>
''' Three instalment states with explicit, non-consecutive codes 1, 2 and 10.
''' </summary>
Public Enum stato_pagamento_rata
    non_pagata = 1
    attesa_pagamento = 2
    pagata = 10
End Enum
