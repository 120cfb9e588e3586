; SP_ köidete sõnaliikide indeks: <märksõna> <tüüp>_<sõnaliik>[|...]
ahoi 41_I
ehkki 41_J
üle 41_D|41_K
