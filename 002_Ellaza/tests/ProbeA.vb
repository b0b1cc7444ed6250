' probe
