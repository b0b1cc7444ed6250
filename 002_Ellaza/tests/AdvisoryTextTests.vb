' (being written)
